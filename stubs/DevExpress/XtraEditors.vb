' Stand-in for DevExpress.XtraEditors (not available here): plain WinForms, only the members this project calls.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>Form with a DevExpress Appearance; the appearance is accepted, not drawn.</summary>
    Public Class XtraForm
        Inherits Form

        Public ReadOnly Property Appearance As New AppearanceObject
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button
    End Class

    ''' <summary>Label whose Appearance font, colour and horizontal alignment are applied.</summary>
    Public Class LabelControl
        Inherits Label

        Private WithEvents m_Appearance As New AppearanceObject

        Public ReadOnly Property Appearance As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property

        Private Sub m_Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_Appearance.Changed
            ' The font and colour are applied whenever they are set, whatever Options.UseFont and
            ' Options.UseForeColor say. In DevExpress those flags decide whether the appearance's
            ' font and colour are used.
            If m_Appearance.Font IsNot Nothing Then Font = m_Appearance.Font
            If Not m_Appearance.ForeColor.IsEmpty Then ForeColor = m_Appearance.ForeColor
            Select Case m_Appearance.TextOptions.HAlignment
                Case HorzAlignment.Center : TextAlign = ContentAlignment.TopCenter
                Case HorzAlignment.Far : TextAlign = ContentAlignment.TopRight
                Case Else : TextAlign = ContentAlignment.TopLeft
            End Select
        End Sub
    End Class

    ''' <summary>Text box editor: EditValue is its text; Properties.ReadOnly and Properties.Appearance are applied.</summary>
    Public Class TextEdit
        Inherits TextBox

        Private ReadOnly m_Properties As RepositoryItemTextEdit

        Public Sub New()
            m_Properties = CreateProperties()
            m_Properties.OwnerEdit = Me
        End Sub

        Protected Overridable Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemTextEdit
        End Function

        Public ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return m_Properties
            End Get
        End Property

        Public Property MenuManager As IDXMenuManager

        Public Property EditValue As Object
            Get
                ' EditValue always reads back as the text string in this stub. A number or date
                ' assigned to it comes back as its ToString text, and Nothing or DBNull comes back
                ' as an empty string. DevExpress keeps the assigned object.
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString())
            End Set
        End Property

        Friend Sub ApplyAppearance(ByVal appearance As AppearanceObject)
            If appearance.Font IsNot Nothing Then Font = appearance.Font
            If Not appearance.ForeColor.IsEmpty Then ForeColor = appearance.ForeColor
            Select Case appearance.TextOptions.HAlignment
                Case HorzAlignment.Center : TextAlign = HorizontalAlignment.Center
                Case HorzAlignment.Far : TextAlign = HorizontalAlignment.Right
                Case Else : TextAlign = HorizontalAlignment.Left
            End Select
        End Sub
    End Class

    ''' <summary>Text box with its Properties.Buttons shown at its right edge; a click raises ButtonClick.</summary>
    Public Class ButtonEdit
        Inherits TextEdit

        Public Event ButtonClick As ButtonPressedEventHandler

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemButtonEdit
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemButtonEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemButtonEdit)
            End Get
        End Property

        Friend Sub ShowButtons()
            For Each old As Control In Controls.OfType(Of Button)().ToArray()
                Controls.Remove(old)
                old.Dispose()
            Next
            For Each editorButton As EditorButton In Properties.Buttons
                Dim shown As EditorButton = editorButton
                Dim button As New Button With {.Dock = DockStyle.Right, .Width = 20, .TabStop = False, .FlatStyle = FlatStyle.Flat,
                                               .Padding = Padding.Empty, .Font = New Font(FontFamily.GenericSansSerif, 6.0!), .Cursor = Cursors.Default,
                                               .Text = If(shown.Kind = ButtonPredefines.Combo, "v", "...")}
                AddHandler button.Click, Sub() RaiseEvent ButtonClick(Me, New ButtonPressedEventArgs(shown))
                Controls.Add(button)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Date picker (short date). DateTime and EditValue (a Date, or Nothing when empty) read and set the date;
    ''' a date outside the picker's range (such as Date.MinValue) leaves it empty, as the real editor shows it.
    ''' </summary>
    Public Class DateEdit
        Inherits DateTimePicker

        Private m_HasValue As Boolean = True

        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Format = DateTimePickerFormat.Short
        End Sub

        ''' <summary>
        ''' These Properties never get an OwnerEdit, so their ReadOnly, Appearance and Buttons do
        ''' nothing to the picker in this stub. In DevExpress, Properties.ReadOnly makes the editor
        ''' read-only.
        ''' </summary>
        Public ReadOnly Property Properties As New RepositoryItemDateEdit
        Public Property MenuManager As IDXMenuManager

        Public Property EditValue As Object
            Get
                Return If(m_HasValue, CObj(Value), Nothing)
            End Get
            Set(ByVal value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    SetEmpty()
                Else
                    DateTime = CDate(value)
                End If
            End Set
        End Property

        Public Property DateTime As Date
            Get
                Return If(m_HasValue, Value, Date.MinValue)
            End Get
            Set(ByVal value As Date)
                If value < MinDate OrElse value > MaxDate Then
                    SetEmpty()
                    Return
                End If
                Dim wasEmpty As Boolean = Not m_HasValue
                Dim changes As Boolean = wasEmpty OrElse Me.Value <> value
                m_HasValue = True
                Format = DateTimePickerFormat.Short
                If Me.Value <> value Then
                    Me.Value = value ' raises EditValueChanged through OnValueChanged
                ElseIf changes Then
                    RaiseEvent EditValueChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Private Sub SetEmpty()
            If Not m_HasValue Then Return
            m_HasValue = False
            Format = DateTimePickerFormat.Custom
            CustomFormat = " "
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)
            m_HasValue = True
            Format = DateTimePickerFormat.Short
            MyBase.OnValueChanged(eventargs)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Ellipsis
        Combo
    End Enum

    Public Class EditorButton
        Public Sub New()
            Me.New(ButtonPredefines.Ellipsis)
        End Sub

        Public Sub New(ByVal kind As ButtonPredefines)
            Me.Kind = kind
        End Sub

        Public ReadOnly Property Kind As ButtonPredefines
    End Class

    Public Delegate Sub ButtonPressedEventHandler(ByVal sender As Object, ByVal e As ButtonPressedEventArgs)

    Public Class ButtonPressedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal button As EditorButton)
            Me.Button = button
        End Sub

        Public ReadOnly Property Button As EditorButton
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>Settings object of an editor (its Properties).</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem

        Private WithEvents m_Appearance As New AppearanceObject
        Private m_ReadOnly As Boolean
        Friend OwnerEdit As TextEdit

        Public ReadOnly Property Appearance As AppearanceObject
            Get
                Return m_Appearance
            End Get
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return m_ReadOnly
            End Get
            Set(ByVal value As Boolean)
                m_ReadOnly = value
                If OwnerEdit IsNot Nothing Then OwnerEdit.ReadOnly = value
            End Set
        End Property

        Private Sub m_Appearance_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_Appearance.Changed
            If OwnerEdit IsNot Nothing Then OwnerEdit.ApplyAppearance(m_Appearance)
        End Sub
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit

        Public Sub New()
            AddHandler Buttons.Changed, Sub()
                                            Dim edit As ButtonEdit = TryCast(OwnerEdit, ButtonEdit)
                                            If edit IsNot Nothing Then edit.ShowButtons()
                                        End Sub
        End Sub

        Public ReadOnly Property Buttons As New ChangeNotifyingCollection(Of EditorButton)
    End Class

    ''' <summary>Time part settings of a DateEdit: accepted, not shown.</summary>
    Public Class RepositoryItemTimeEdit
        Inherits RepositoryItemButtonEdit
    End Class

    ''' <summary>Settings of a DateEdit: its buttons are accepted; the picker shows its own drop-down.</summary>
    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemButtonEdit

        Public ReadOnly Property VistaTimeProperties As New RepositoryItemTimeEdit
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
    End Class

End Namespace
