''' <summary>
''' Test.Change_ の表示位置・文字寄せに渡す値
''' </summary>
Public Class Label
    Public Enum Halign
        left = ContentAlignment.TopLeft
        center = HorizontalAlignment.Center
    End Enum
End Class
