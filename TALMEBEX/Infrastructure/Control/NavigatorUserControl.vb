Namespace TALMEBEX.Infrastructure.Control

    ''' <summary>
    ''' A record bar over a BindingSource: its label, the current item's DisplayMember value with its
    ''' position, the move buttons and Add, Edit and Delete. Add, Edit and Delete, and Next and Previous
    ''' when a handler takes them, are left to the form through the *ItemClick events.
    ''' </summary>
    Public Class NavigatorUserControl : Inherits UserControl

        Public Event AddNewItemClick As EventHandler
        Public Event EditItemClick As EventHandler
        Public Event DeleteItemClick As EventHandler
        ''' <summary>
        ''' A handler that sets Handled to True keeps the navigator from moving; the move runs only
        ''' after every handler has returned with Handled still False.
        ''' </summary>
        Public Event MoveNextItemClick As EventHandler(Of HandledEventArgs)
        Public Event MovePreviousItemClick As EventHandler(Of HandledEventArgs)

        Private ReadOnly _toolStrip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden}
        Private ReadOnly _label As New ToolStripLabel
        ''' <summary>
        ''' With AutoSize off, the label stays 220 pixels wide whatever text ShowCurrent puts in it,
        ''' and longer text is clipped.
        ''' </summary>
        Private ReadOnly _position As New ToolStripLabel With {.AutoSize = False, .Width = 220}
        Private WithEvents BindingNavigatorMoveFirstItem As New ToolStripButton("|<")
        Private WithEvents BindingNavigatorMovePreviousItem As New ToolStripButton("<")
        Private WithEvents BindingNavigatorMoveNextItem As New ToolStripButton(">")
        Private WithEvents BindingNavigatorMoveLastItem As New ToolStripButton(">|")
        Private WithEvents BindingNavigatorAddNewItem As New ToolStripButton("Add")
        Private WithEvents BindingNavigatorEditItem As New ToolStripButton("Edit")
        Private WithEvents _deleteItem As New ToolStripButton("Delete")
        ''' <summary>
        ''' WithEvents ties ShowCurrent's Handles clause to whichever source is in this field, so
        ''' assigning a new source unhooks the old one and hooks the new one.
        ''' </summary>
        Private WithEvents _bindingSource As BindingSource
        ''' <summary>
        ''' ANDed into the Enabled value of every move button in ShowCurrent, so False disables them
        ''' whatever the position is.
        ''' </summary>
        Private _enableNavigation As Boolean = True
        Private _childNavigator As NavigatorUserControl
        Private _displayMember As String = String.Empty

        Public Property ValueMember As String
        Public Property AnyError As Boolean
        Public Property CurrentlyAdding As Boolean
        Public Property CurrentlyEditing As Boolean
        Public Property DateValue As Date
        Public Property PenEnabled As Boolean
        Public Property PenVisible As Boolean
        Public Property UseDateTimeOffset As Boolean
        ''' <summary>
        ''' Set by the parent's MychildNavigator setter and followed upward by EnableNavigation.
        ''' </summary>
        Public Property MyParentNavigator As NavigatorUserControl

        Public Sub New()
            ' The position label sits between the previous and next buttons, and the separator
            ' splits the move buttons from Add, Edit and Delete.
            _toolStrip.Items.AddRange(New ToolStripItem() {_label, BindingNavigatorMoveFirstItem, BindingNavigatorMovePreviousItem, _position,
                BindingNavigatorMoveNextItem, BindingNavigatorMoveLastItem, New ToolStripSeparator, BindingNavigatorAddNewItem, BindingNavigatorEditItem, _deleteItem})
            Controls.Add(_toolStrip)
            Size = New Size(800, 25)
            ' With no source yet, ShowCurrent sees position -1 and count 0, so the text is empty
            ' and all four move buttons start disabled.
            ShowCurrent()
        End Sub

        Public Property BindingSource As BindingSource
            Get
                Return _bindingSource
            End Get
            Set(ByVal value As BindingSource)
                _bindingSource = value
                ' The source's events report only later changes, so the bar is refreshed here for
                ' the source's state at the time it is assigned.
                ShowCurrent()
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return _displayMember
            End Get
            Set(ByVal value As String)
                _displayMember = value
                ' Re-reads the shown value, since the display member is looked up afresh on each
                ' refresh.
                ShowCurrent()
            End Set
        End Property

        Public Property NavigatorLabelText As String
            Get
                Return _label.Text
            End Get
            Set(ByVal value As String)
                _label.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the delete button itself so a form can work on it directly, while Add and Edit
        ''' are reached only through the properties below.
        ''' </summary>
        Public ReadOnly Property BindingNavigatorDeleteItem As ToolStripButton
            Get
                Return _deleteItem
            End Get
        End Property

        ''' <summary>
        ''' Available hides the button and takes it out of the strip's layout, whereas the Enabled
        ''' properties below only grey it out.
        ''' </summary>
        Public Property NavigatorAddIsUsed As Boolean
            Get
                Return BindingNavigatorAddNewItem.Available
            End Get
            Set(ByVal value As Boolean)
                BindingNavigatorAddNewItem.Available = value
            End Set
        End Property

        Public Property NavigatorEditIsUsed As Boolean
            Get
                Return BindingNavigatorEditItem.Available
            End Get
            Set(ByVal value As Boolean)
                BindingNavigatorEditItem.Available = value
            End Set
        End Property

        Public Property NavigatorDeleteIsUsed As Boolean
            Get
                Return _deleteItem.Available
            End Get
            Set(ByVal value As Boolean)
                _deleteItem.Available = value
            End Set
        End Property

        Public Property NavigatorAddIsEnabled As Boolean
            Get
                Return BindingNavigatorAddNewItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                BindingNavigatorAddNewItem.Enabled = value
            End Set
        End Property

        Public Property NavigatorEditIsEnabled As Boolean
            Get
                Return BindingNavigatorEditItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                BindingNavigatorEditItem.Enabled = value
            End Set
        End Property

        Public Property NavigatorDeleteIsEnabled As Boolean
            Get
                Return _deleteItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                _deleteItem.Enabled = value
            End Set
        End Property

        ''' <summary>Turns the move buttons on or off, here and on the parent navigators above.</summary>
        Public Property EnableNavigation As Boolean
            Get
                Return _enableNavigation
            End Get
            Set(ByVal value As Boolean)
                _enableNavigation = value
                ShowCurrent()
                ' The call repeats upward until it reaches a navigator with no parent; children
                ' are not changed.
                If MyParentNavigator IsNot Nothing Then MyParentNavigator.EnableNavigation = value
            End Set
        End Property

        Public Property MychildNavigator As NavigatorUserControl
            Get
                Return _childNavigator
            End Get
            Set(ByVal value As NavigatorUserControl)
                _childNavigator = value
                ' Links back so that turning navigation on or off in the child also reaches this
                ' navigator.
                If value IsNot Nothing Then value.MyParentNavigator = Me
            End Set
        End Property

        Private Sub ShowCurrent() Handles _bindingSource.PositionChanged, _bindingSource.ListChanged, _bindingSource.CurrentItemChanged
            ' The starting values of -1 and 0 stand for "no source" and make every move-button
            ' test below come out False.
            Dim position As Integer = -1
            Dim count As Integer = 0
            _position.Text = String.Empty
            If _bindingSource IsNot Nothing Then
                position = _bindingSource.Position
                count = _bindingSource.Count
                ' Current is read only while the position is inside the list; an empty list leaves
                ' the text blank.
                Dim current As Object = If(position >= 0 AndAlso position < count, _bindingSource.Current, Nothing)
                If current IsNot Nothing Then
                    ' The property is looked up by name on the item itself; an empty or unknown
                    ' DisplayMember gives Nothing, and then only the counter is shown.
                    Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(current)(_displayMember)
                    ' The position is shown 1-based: a DisplayMember value of "Smith" at position
                    ' 2 of 5 items reads "Smith  (3 of 5)".
                    _position.Text = If(prop Is Nothing, String.Empty, Convert.ToString(prop.GetValue(current)) & "  ") & String.Format("({0} of {1})", position + 1, count)
                End If
            End If
            ' For example, position 0 of 3 disables first and previous but enables next and last,
            ' while position 0 of 1 disables all four.
            BindingNavigatorMoveFirstItem.Enabled = _enableNavigation AndAlso position > 0
            BindingNavigatorMovePreviousItem.Enabled = _enableNavigation AndAlso position > 0
            BindingNavigatorMoveNextItem.Enabled = _enableNavigation AndAlso position < count - 1
            BindingNavigatorMoveLastItem.Enabled = _enableNavigation AndAlso position < count - 1
        End Sub

        Private Sub MoveFirst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BindingNavigatorMoveFirstItem.Click
            ' The button is enabled only when a source exists with its position above 0, so a
            ' click always finds _bindingSource set.
            _bindingSource.MoveFirst()
        End Sub

        Private Sub MoveLast_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BindingNavigatorMoveLastItem.Click
            _bindingSource.MoveLast()
        End Sub

        Private Sub MoveNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BindingNavigatorMoveNextItem.Click
            Dim args As New HandledEventArgs
            ' RaiseEvent calls the handlers synchronously, so Handled already holds their answer
            ' when it is checked on the next line.
            RaiseEvent MoveNextItemClick(Me, args)
            If Not args.Handled Then _bindingSource.MoveNext()
        End Sub

        Private Sub MovePrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BindingNavigatorMovePreviousItem.Click
            Dim args As New HandledEventArgs
            RaiseEvent MovePreviousItemClick(Me, args)
            If Not args.Handled Then _bindingSource.MovePrevious()
        End Sub

        Private Sub AddNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BindingNavigatorAddNewItem.Click
            ' The navigator is passed as sender instead of the button, so a handler can tell which
            ' navigator was clicked when one form holds several.
            RaiseEvent AddNewItemClick(Me, e)
        End Sub

        Private Sub Edit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BindingNavigatorEditItem.Click
            RaiseEvent EditItemClick(Me, e)
        End Sub

        Private Sub Delete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _deleteItem.Click
            RaiseEvent DeleteItemClick(Me, e)
        End Sub
    End Class
End Namespace
