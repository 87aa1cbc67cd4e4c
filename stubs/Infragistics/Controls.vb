' Stand-in for the Infragistics buttons, labels, panels, group boxes, editors, calendar combo and progress
' bar: each is the matching standard Win Forms control; appearances are kept, and labels and panels show
' their colours (labels also their font and alignment).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Infragistics.Win.Misc

    ' Drawn in the button colour, not the (often white) background of the panel it sits on.
    Public Class UltraButton
        Inherits Button

        Public Sub New()
            BackColor = SystemColors.Control
        End Sub
    End Class

    Public Class UltraLabel
        Inherits Label
        Private _Appearance As Appearance

        Public Property Appearance As Appearance
            Get
                Return _Appearance
            End Get
            Set(ByVal value As Appearance)
                _Appearance = value
                ForeColor = value.ForeColor
                BackColor = value.BackColor
                Dim size As Single = If(value.FontData.SizeInPoints > 0, value.FontData.SizeInPoints, Font.SizeInPoints)
                Font = New Font(Font.FontFamily, size, If(value.FontData.BoldAsString = "True", FontStyle.Bold, FontStyle.Regular))
                TextAlign = CType([Enum].Parse(GetType(ContentAlignment), If(value.TextVAlignAsString, "Top") & If(value.TextHAlignAsString, "Left")), ContentAlignment)
            End Set
        End Property
    End Class

    Public Class UltraPanel
        Inherits Panel
        Private _Appearance As Appearance

        Public ReadOnly Property ClientArea As New Panel With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(ClientArea)
        End Sub

        ' The client area also follows the panel's size at once, not only when a suspended layout resumes,
        ' so the designer's anchored children keep their distances to its edges.
        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If ClientArea IsNot Nothing Then ClientArea.Size = ClientSize
        End Sub

        Public Property Appearance As Appearance
            Get
                Return _Appearance
            End Get
            Set(ByVal value As Appearance)
                _Appearance = value
                BackColor = value.BackColor
            End Set
        End Property
    End Class

    Public Class UltraGroupBox
        Inherits GroupBox
        Implements ISupportInitialize

        Public Property HeaderAppearance As Appearance

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinEditors

    Public Class UltraCheckEditor
        Inherits CheckBox
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UltraTextEditor
        Inherits TextBox
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinSchedule

    Public Class UltraCalendarCombo
        Inherits DateTimePicker
        Implements ISupportInitialize

        Public ReadOnly Property DateButtons As New List(Of CalendarCombo.DateButton)
        Public Property NonAutoSizeHeight As Integer

        Public Sub New()
            Format = DateTimePickerFormat.Short
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinSchedule.CalendarCombo

    Public Class DateButton
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinProgressBar

    Public Class UltraProgressBar
        Inherits ProgressBar

        Public Property Appearance As Appearance
    End Class

End Namespace
