Namespace Global.TALMEBEX.Infrastructure.Control

    Public Enum AcceptedType
        AlphaNumeric
        Numeric
    End Enum

    ''' <summary>
    ''' A combo box whose choice cannot change while it is read-only.
    ''' </summary>
    Public Class WICComboBox
        Inherits ComboBox

        Public Property AllowNull As Boolean
        Public Property MyActiveList As Object
        Public Property MyList As Object
        Public Property [ReadOnly] As Boolean
        Public Property Type As AcceptedType

        Public Overrides Property SelectedIndex As Integer
            Get
                Return MyBase.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                If Not [ReadOnly] Then MyBase.SelectedIndex = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Marks required labels and keeps numeric boxes to digits.
    ''' </summary>
    Public Class WICExtender
        Inherits Component

        Private ReadOnly _numericBoxes As New List(Of TextBox)()
        Private ReadOnly _canBeNegative As New Dictionary(Of TextBox, Boolean)()

        ''' <summary>
        ''' A required label starts with one "*" and is red; otherwise it has no "*" and the
        ''' parent's color.
        ''' </summary>
        Public Sub SetRequired(ByVal label As Label, ByVal required As Boolean)
            label.Text = label.Text.TrimStart("*"c)
            If required Then
                label.Text = "*" & label.Text
                label.ForeColor = Color.Red
            Else
                label.ResetForeColor()
            End If
        End Sub

        Public Sub SetValueType(ByVal box As TextBox, ByVal type As AcceptedType)
            RemoveHandler box.KeyPress, AddressOf NumericBox_KeyPress
            _numericBoxes.Remove(box)
            If type = AcceptedType.Numeric Then
                AddHandler box.KeyPress, AddressOf NumericBox_KeyPress
                _numericBoxes.Add(box)
            End If
        End Sub

        Public Sub SetCanBeNegative(ByVal box As TextBox, ByVal canBeNegative As Boolean)
            _canBeNegative(box) = canBeNegative
        End Sub

        ''' <summary>
        ''' The number of digits the box takes; 0 leaves its MaxLength as it is.
        ''' </summary>
        Public Sub SetIntegerLength(ByVal box As TextBox, ByVal length As Byte)
            If length > 0 Then box.MaxLength = length
        End Sub

        Private Sub NumericBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            Dim negative As Boolean = False
            _canBeNegative.TryGetValue(DirectCast(sender, TextBox), negative)
            If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse (negative AndAlso e.KeyChar = "-"c)) Then
                e.Handled = True
            End If
        End Sub

        Public Sub CleanUp()
            For Each box As TextBox In _numericBoxes
                RemoveHandler box.KeyPress, AddressOf NumericBox_KeyPress
            Next
            _numericBoxes.Clear()
            _canBeNegative.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' A binding that gives the bound property no value (Nothing, not DBNull) for an empty box or
    ''' a combo box without a choice.
    ''' </summary>
    Public Class WicBinding
        Inherits Binding

        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String, ByVal formattingEnabled As Boolean)
            Me.New(propertyName, dataSource, dataMember, formattingEnabled, DataSourceUpdateMode.OnValidation)
        End Sub

        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String, ByVal formattingEnabled As Boolean, ByVal updateMode As DataSourceUpdateMode)
            MyBase.New(propertyName, dataSource, dataMember, formattingEnabled, updateMode)
            DataSourceNullValue = Nothing
        End Sub
    End Class

End Namespace

Namespace Global.TALMEBEX.Infrastructure.Layout

    ''' <summary>
    ''' Base of the screens: the caption, the unit that rights are asked for, a focus box and the
    ''' audit labels.
    ''' </summary>
    Public Class BaseClass_Form
        Inherits Form

        Protected _canExecute As Boolean
        Friend txtFocus As New TextBox() With {.Location = New Point(-200, -200)}
        Friend lblmodifiedDate As New Label()
        Friend lblModifiedUser As New Label()

        Public Sub New()
            Controls.AddRange(New System.Windows.Forms.Control() {txtFocus, lblmodifiedDate, lblModifiedUser})
        End Sub

        Public Property HeaderText As String

        ''' <summary>
        ''' The unit name rights are asked for: the screen's caption.
        ''' </summary>
        Public ReadOnly Property ViewName As String
            Get
                Return HeaderText
            End Get
        End Property

        ''' <summary>
        ''' The screens set _canExecute and their controls; the base has nothing more to set.
        ''' </summary>
        Protected Overridable Sub SetSecurity()
        End Sub
    End Class

End Namespace
