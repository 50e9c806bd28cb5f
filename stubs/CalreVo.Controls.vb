' Stand-in for the vendor's control library (namespace CalreVo.Controls): a text box and a time
' box made of standard Windows Forms controls, with the members the plug-in's dialog uses.
Namespace CalreVo.Controls

    Public Enum eTextBoxDataType
        Text
        Number
    End Enum

    Public Enum eDateTimeBoxDataType
        Creneau
    End Enum

    ''' <summary>
    ''' What both boxes share: a label at their left.
    ''' </summary>
    Public MustInherit Class VSLabelBox
        Inherits UserControl

        Protected ReadOnly _Label As New Label With {.AutoSize = True, .Location = New Point(0, 3)}

        Public Property LabelText As String
            Get
                Return _Label.Text
            End Get
            Set(value As String)
                _Label.Text = value
            End Set
        End Property

        Public Property LabelFont As Font
            Get
                Return _Label.Font
            End Get
            Set(value As Font)
                _Label.Font = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A label, then a text box between a left and a right button. With Autoscaling the box sits
    ''' at the right edge, else at BoxLeft. A Number box takes digits and a minus sign only.
    ''' </summary>
    Public Class VSTextBox
        Inherits VSLabelBox

        Private ReadOnly _TextBox As New TextBox
        Private ReadOnly _LButton As New Button With {.Visible = False}
        Private ReadOnly _RButton As New Button With {.Visible = False}
        Private _Autoscaling As Boolean
        Private _BoxLeft As Integer
        Private _BoxWidth As Integer = 100

        Public Event LeftButtonClick As EventHandler
        Public Event RightButtonClick As EventHandler

        Public Sub New()
            Controls.AddRange({_Label, _LButton, _TextBox, _RButton})
            AddHandler _LButton.Click, Sub(s, e) RaiseEvent LeftButtonClick(Me, e)
            AddHandler _RButton.Click, Sub(s, e) RaiseEvent RightButtonClick(Me, e)
            AddHandler _TextBox.KeyPress, AddressOf TextBox_KeyPress
        End Sub

        Public Property BoxDataType As eTextBoxDataType
        Public Property MinValue As Integer
        ' Set by the dialog's designer, which asks for no underline and empty tooltips: kept only.
        Public Property LabelUnderLine As Boolean
        Public Property ShowTooltipOnText As Boolean
        Public Property ToolTipLButton As String
        Public Property ToolTipRButton As String
        Public Property ToolTipRButton2 As String

        Public Property Autoscaling As Boolean
            Get
                Return _Autoscaling
            End Get
            Set(value As Boolean)
                _Autoscaling = value
                PerformLayout()
            End Set
        End Property

        Public Property BoxLeft As Integer
            Get
                Return _BoxLeft
            End Get
            Set(value As Integer)
                _BoxLeft = value
                PerformLayout()
            End Set
        End Property

        Public Property BoxWidth As Integer
            Get
                Return _BoxWidth
            End Get
            Set(value As Integer)
                _BoxWidth = value
                PerformLayout()
            End Set
        End Property

        Public Property BoxText As String
            Get
                Return _TextBox.Text
            End Get
            Set(value As String)
                _TextBox.Text = value
            End Set
        End Property

        ''' <summary>The number in the box, never below MinValue; 0 when the box holds none.</summary>
        Public Property Value As Decimal
            Get
                Dim l_Valeur As Decimal
                Decimal.TryParse(_TextBox.Text, l_Valeur)
                Return Math.Max(l_Valeur, MinValue)
            End Get
            Set(value As Decimal)
                _TextBox.Text = value.ToString
            End Set
        End Property

        Public Property TextAlign As HorizontalAlignment
            Get
                Return _TextBox.TextAlign
            End Get
            Set(value As HorizontalAlignment)
                _TextBox.TextAlign = value
            End Set
        End Property

        Public Property LbtnImage As Image
            Get
                Return _LButton.Image
            End Get
            Set(value As Image)
                _LButton.Image = value
            End Set
        End Property

        Public Property RbtnImage As Image
            Get
                Return _RButton.Image
            End Get
            Set(value As Image)
                _RButton.Image = value
            End Set
        End Property

        Public Property LbtnVisible As Boolean
            Get
                Return _LButton.Visible
            End Get
            Set(value As Boolean)
                _LButton.Visible = value
                PerformLayout()
            End Set
        End Property

        Public Property RbtnVisible As Boolean
            Get
                Return _RButton.Visible
            End Get
            Set(value As Boolean)
                _RButton.Visible = value
                PerformLayout()
            End Set
        End Property

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim l_Hauteur As Integer = Height
            Dim l_Gauche As Integer = If(_Autoscaling, Width - _BoxWidth, _BoxLeft)
            Dim l_Largeur As Integer = _BoxWidth
            _LButton.Bounds = New Rectangle(l_Gauche - l_Hauteur, 0, l_Hauteur, l_Hauteur)
            If _RButton.Visible Then l_Largeur -= l_Hauteur
            _TextBox.Bounds = New Rectangle(l_Gauche, 0, l_Largeur, l_Hauteur)
            _RButton.Bounds = New Rectangle(l_Gauche + l_Largeur, 0, l_Hauteur, l_Hauteur)
        End Sub

        Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
            If BoxDataType = eTextBoxDataType.Number AndAlso Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = "-"c) Then
                e.Handled = True
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A label and a time picker (HH:mm). Creneau is the length of a time slot, in minutes.
    ''' </summary>
    Public Class VSDateTimeBox
        Inherits VSLabelBox

        Private ReadOnly _Picker As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "HH:mm", .Width = 80}

        Public Sub New()
            Controls.AddRange({_Label, _Picker})
        End Sub

        Public Property BoxDataType As eDateTimeBoxDataType
        Public Property Creneau As Short

        Public Property BoxDate As Date
            Get
                Return _Picker.Value
            End Get
            Set(value As Date)
                _Picker.Value = value
            End Set
        End Property

        Public ReadOnly Property MinDate As Date
            Get
                Return _Picker.MinDate
            End Get
        End Property

        Public Property TimeBtnVisible As Boolean
            Get
                Return _Picker.ShowUpDown
            End Get
            Set(value As Boolean)
                _Picker.ShowUpDown = value
            End Set
        End Property

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            _Picker.Location = New Point(Width - _Picker.Width, 0)
        End Sub
    End Class

End Namespace
