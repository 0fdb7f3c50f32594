' Stand-in for the vendor's WinForms editors (text, spin, time, check, combo box, radio group,
' button, message box) that the settings form uses. Each is a plain Windows Forms control with the
' members the form's designer and code call: EditValue holds the edited value, raises
' EditValueChanged when it changes and follows what the user types or picks.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' Each editor keeps EditValue in its own field beside the Windows Forms state, and raises a
    ''' _setting flag while the setter pushes that value into the control. The flag stops the
    ''' control's own change events from feeding the value back. User edits travel the other way,
    ''' through Parse or the selected item.
    ''' </summary>
    Public NotInheritable Class XtraMessageBox
        Public Shared Function Show(text As String) As DialogResult
            ' Opens the plain Windows Forms message box, not the skinned DevExpress dialog.
            Return MessageBox.Show(text)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class

    ''' <summary>Editor settings the designer sets through Properties; the styling ones are kept only.</summary>
    Public Class EditProperties
        Implements ISupportInitialize

        Public ReadOnly Property Buttons As New List(Of EditorButton)
        Public ReadOnly Property Mask As New MaskProperties

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class MaskProperties
        Public Property EditMask As String = ""
    End Class

    Public Class TextEditProperties
        Inherits EditProperties

        Private ReadOnly _box As TextBox

        Public Sub New(box As TextBox)
            _box = box
        End Sub

        Public Property PasswordChar As Char
            Get
                Return _box.PasswordChar
            End Get
            Set(value As Char)
                _box.PasswordChar = value
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return _box.MaxLength
            End Get
            Set(value As Integer)
                _box.MaxLength = value
            End Set
        End Property

        ' Spin editors: the up and down keys step within MinValue..MaxValue when MaxValue is set.
        Public Property IsFloatValue As Boolean = True
        Public Property MinValue As Decimal
        Public Property MaxValue As Decimal
    End Class

    Public Class TextEdit
        Inherits TextBox

        Private _value As Object
        Private _setting As Boolean

        Public Sub New()
            Properties = New TextEditProperties(Me)
        End Sub

        Public ReadOnly Property Properties As TextEditProperties
        Public Property StyleController As Object
        Public Property SuperTip As SuperToolTip

        Public Event EditValueChanged As EventHandler

        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                If Object.Equals(_value, value) Then Return
                _value = value
                _setting = True
                Try
                    Text = Display(value)
                Finally
                    _setting = False
                End Try
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overridable Function Display(value As Object) As String
            Return If(value Is Nothing, "", value.ToString())
        End Function

        ''' <summary>The value the typed text stands for; the current value when the text is no value yet.</summary>
        Protected Overridable Function Parse(text As String) As Object
            Return text
        End Function

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If _setting Then Return
            Dim v = Parse(Text)
            If Object.Equals(_value, v) Then Return
            _value = v
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A number editor: EditValue is a Decimal (Nothing when empty).</summary>
    Public Class SpinEdit
        Inherits TextEdit

        Protected Overrides Function Parse(text As String) As Object
            Dim d As Decimal
            Return If(Decimal.TryParse(text, d), CObj(d), Nothing)
        End Function

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            Dim c = e.KeyChar
            If Not (Char.IsControl(c) OrElse Char.IsDigit(c) OrElse (Properties.IsFloatValue AndAlso (c = "."c OrElse c = ","c))) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
                ' Steps by a fixed 1 whatever the editor's settings, where the DevExpress spin
                ' editor steps by Properties.Increment; an empty editor counts as 0, so pressing
                ' Up on it gives 1.
                Dim d As Decimal = If(EditValue Is Nothing, 0D, CDec(EditValue)) + If(e.KeyCode = Keys.Up, 1D, -1D)
                If Properties.MaxValue > Properties.MinValue Then d = Math.Min(Math.Max(d, Properties.MinValue), Properties.MaxValue)
                EditValue = d
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub
    End Class

    ''' <summary>A time editor: EditValue and Time are a Date shown through Properties.Mask.EditMask.</summary>
    Public Class TimeEdit
        Inherits TextEdit

        Public Property Time As Date
            Get
                Return If(EditValue Is Nothing, Date.MinValue, CDate(EditValue))
            End Get
            Set(value As Date)
                EditValue = value
            End Set
        End Property

        Protected Overrides Function Display(value As Object) As String
            Return If(value Is Nothing, "", CDate(value).ToString(If(Properties.Mask.EditMask = "", "t", Properties.Mask.EditMask)))
        End Function

        ' A typed time keeps the date of the value it replaces.
        Protected Overrides Function Parse(text As String) As Object
            Dim d As Date
            If Not Date.TryParse(text, d) Then Return EditValue
            Return If(EditValue Is Nothing, d, Time.Date + d.TimeOfDay)
        End Function
    End Class

    Public Class CheckEditProperties
        Inherits EditProperties

        Private ReadOnly _box As CheckBox

        Public Sub New(box As CheckBox)
            _box = box
        End Sub

        Public Property Caption As String
            Get
                Return _box.Text
            End Get
            Set(value As String)
                _box.Text = value
            End Set
        End Property
    End Class

    ''' <summary>A check box whose EditValue is Checked.</summary>
    Public Class CheckEdit
        Inherits CheckBox

        Public Sub New()
            Properties = New CheckEditProperties(Me)
        End Sub

        Public ReadOnly Property Properties As CheckEditProperties
        Public Property StyleController As Object

        Public Event EditValueChanged As EventHandler

        Public Property EditValue As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                Checked = CBool(value)
            End Set
        End Property

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            RaiseEvent EditValueChanged(Me, e)
        End Sub
    End Class

    Public Class ComboBoxProperties
        Inherits EditProperties

        Private ReadOnly _box As ComboBox

        Public Sub New(box As ComboBox)
            _box = box
        End Sub

        ''' <summary>
        ''' Hands out the Windows Forms list of the combo box itself, not the DevExpress
        ''' ComboBoxItemCollection type.
        ''' </summary>
        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return _box.Items
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A combo box whose EditValue is the chosen or typed text. Changing the list leaves EditValue
    ''' as it is; BeforePopup is raised as the list opens.
    ''' </summary>
    Public Class ComboBoxEdit
        Inherits ComboBox

        Private _value As Object
        Private _setting As Boolean

        Public Sub New()
            Properties = New ComboBoxProperties(Me)
        End Sub

        Public ReadOnly Property Properties As ComboBoxProperties
        Public Property StyleController As Object

        Public Event EditValueChanged As EventHandler
        Public Event BeforePopup As EventHandler

        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                If Object.Equals(_value, value) Then Return
                _value = value
                _setting = True
                Try
                    Text = If(value Is Nothing, "", value.ToString())
                Finally
                    _setting = False
                End Try
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnDropDown(e As EventArgs)
            RaiseEvent BeforePopup(Me, e)
            MyBase.OnDropDown(e)
        End Sub

        Protected Overrides Sub OnSelectionChangeCommitted(e As EventArgs)
            MyBase.OnSelectionChangeCommitted(e)
            If SelectedItem IsNot Nothing Then EditValue = SelectedItem
        End Sub

        ' Only the user's typing changes the value: the list changing under the text does not.
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not _setting AndAlso Focused Then EditValue = Text
        End Sub
    End Class

    Public Class RadioGroupProperties
        Inherits EditProperties

        Public Sub New(owner As RadioGroup)
            Items = New RadioGroupItemCollection(owner)
        End Sub

        Public ReadOnly Property Items As RadioGroupItemCollection
    End Class

    ''' <summary>One radio button per item, stacked; EditValue is the Value of the checked item.</summary>
    Public Class RadioGroup
        Inherits Panel

        Private _value As Object
        Private _setting As Boolean

        Public Sub New()
            Properties = New RadioGroupProperties(Me)
        End Sub

        Public ReadOnly Property Properties As RadioGroupProperties
        Public Property StyleController As Object

        Public Event EditValueChanged As EventHandler

        Public Property EditValue As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                If Object.Equals(_value, value) Then Return
                _value = value
                _setting = True
                Try
                    For Each it In Properties.Items
                        it.Button.Checked = SameValue(it.Value, value)
                    Next
                Finally
                    _setting = False
                End Try
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' Values compare as Visual Basic compares them, so an enum or a numeric text matches its number.
        Private Shared Function SameValue(a As Object, b As Object) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Try
                Return CBool(a = b)
            Catch ex As InvalidCastException
                Return False
            End Try
        End Function

        Friend Sub AddButton(item As RadioGroupItem)
            Dim b As New RadioButton With {.Text = item.Description, .Enabled = item.Enabled, .TextAlign = ContentAlignment.MiddleLeft}
            AddHandler b.CheckedChanged, Sub()
                                             If b.Checked AndAlso Not _setting Then EditValue = item.Value
                                         End Sub
            item.Button = b
            Controls.Add(b)
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim n = Properties.Items.Count
            For i = 0 To n - 1
                Properties.Items(i).Button.SetBounds(2, i * Height \ n, Width - 4, Height \ n)
            Next
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button

        Public Sub New()
            TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub

        Public Property StyleController As Object
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Combo
    End Enum

    ''' <summary>A button drawn in an editor: kept only, the stand-in editors draw none.</summary>
    Public Class EditorButton
        Public Sub New()
        End Sub

        Public Sub New(kind As ButtonPredefines)
        End Sub
    End Class

    Public Class RadioGroupItem
        Private _enabled As Boolean = True

        Public Sub New(value As Object, description As String)
            Me.Value = value
            Me.Description = description
        End Sub

        Public Property Value As Object
        Public Property Description As String
        Friend Button As RadioButton

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                If Button IsNot Nothing Then Button.Enabled = value
            End Set
        End Property
    End Class

    Public Class RadioGroupItemCollection
        Inherits List(Of RadioGroupItem)

        Private ReadOnly _owner As RadioGroup

        Public Sub New(owner As RadioGroup)
            _owner = owner
        End Sub

        ''' <summary>
        ''' Only AddRange makes a radio button for each item. An item put in through the inherited
        ''' Add gets none, whereas DevExpress shows every item in the collection.
        ''' </summary>
        Public Shadows Sub AddRange(items As RadioGroupItem())
            For Each it In items
                Add(it)
                _owner.AddButton(it)
            Next
        End Sub
    End Class

End Namespace
