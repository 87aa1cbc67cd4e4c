' Stand-in for the Infragistics.Win appearance types: Appearance and FontData keep what the designers set
' (the controls here draw only a few of them), and the enums hold the values the program uses.
Imports System.Drawing

Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum GradientAlignment
        Element
    End Enum

    Public Enum GradientStyle
        Horizontal
        Vertical
        ForwardDiagonal
    End Enum

    Public Enum HAlign
        [Default]
        Right
    End Enum

    Public Enum HeaderStyle
        WindowsXPCommand
    End Enum

    Public Enum TextTrimming
        EllipsisCharacter
    End Enum

    Public Enum UIElementBorderStyle
        [Default]
        Solid
        Dotted
    End Enum

    Public Class Appearance
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BackGradientAlignment As GradientAlignment
        Public Property BackGradientStyle As GradientStyle
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public ReadOnly Property FontData As New FontData
        Public Property TextHAlign As HAlign
        Public Property TextHAlignAsString As String
        Public Property TextVAlignAsString As String
        Public Property TextTrimming As TextTrimming
    End Class

    Public Class FontData
        Public Property BoldAsString As String
        Public Property SizeInPoints As Single
    End Class

End Namespace
