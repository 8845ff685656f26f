''' <summary>
''' Sets SerialNo to "SN" plus the low nibble of bytes 777 to 780 of SNFILE, each in decimal. A
''' missing file keeps "SN9999", and a failed or too-short read stores its message in ex_catch.
''' </summary>
Public Class SN

    Public SerialNo As String = "SN9999"
    Public ex_catch As String = ""
    Public Sub GetSN()
        Dim ByData() As Byte

        If System.IO.File.Exists(SNFILE) Then

            Try
                ByData = System.IO.File.ReadAllBytes(SNFILE)

                With Me

                    .SerialNo = "SN" & (ByData(777) And &HF).ToString() & (ByData(778) And &HF).ToString() & (ByData(779) And &HF).ToString() & (ByData(780) And &HF).ToString()

                End With

            Catch ex As Exception
                ex_catch = ex.Message
            End Try

        End If


    End Sub
End Class
