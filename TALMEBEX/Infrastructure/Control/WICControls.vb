Namespace TALMEBEX.Infrastructure.Control

    Public Enum AcceptedType
        Unknown
    End Enum

    ''' <summary>
    ''' A BindingSource that behaves on Mono as on .NET. It works out the list of a DataSource and
    ''' DataMember pair itself: the member's value on the current item of a parent source, or an empty
    ''' list of the member's type while there is none (Mono lists the wrong items while a parent is being
    ''' rebound, and clears a member set on a type); a new list starts at its first item. Current is
    ''' Nothing while the position is outside the list, AddNew makes the new item current, and the bound
    ''' controls show the current item's values, Nothing included, also after the list is reset, and are
    ''' cleared while the list is empty.
    ''' </summary>
    Public Class WICBindingSource : Inherits BindingSource
        Private _source As Object
        Private _member As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Shadows ReadOnly Property Current As Object
            Get
                If Position < 0 OrElse Position >= Count Then Return Nothing
                Return MyBase.Current
            End Get
        End Property

        Public Shadows Property DataSource As Object
            Get
                Return _source
            End Get
            Set(ByVal value As Object)
                Dim parent As BindingSource = TryCast(_source, BindingSource)
                If parent IsNot Nothing Then
                    RemoveHandler parent.CurrentChanged, AddressOf ParentCurrentChanged
                    RemoveHandler parent.ListChanged, AddressOf ParentListChanged
                End If
                _source = value
                parent = TryCast(value, BindingSource)
                If parent IsNot Nothing Then
                    AddHandler parent.CurrentChanged, AddressOf ParentCurrentChanged
                    AddHandler parent.ListChanged, AddressOf ParentListChanged
                End If
                ShowList()
            End Set
        End Property

        Public Shadows Property DataMember As String
            Get
                Return _member
            End Get
            Set(ByVal value As String)
                _member = If(value, String.Empty)
                ShowList()
            End Set
        End Property

        ''' <summary>
        ''' A reset list, as one that was sorted, shows its current item again in the bound controls; a
        ''' change of the current item raises CurrentItemChanged, which Mono raises only while editing;
        ''' the removal of the current item raises PositionChanged for the item that takes its place,
        ''' which Mono does not raise.
        ''' </summary>
        Protected Overrides Sub OnListChanged(ByVal e As ListChangedEventArgs)
            Dim currentDeleted As Boolean = e.ListChangedType = ListChangedType.ItemDeleted AndAlso e.NewIndex = Position
            MyBase.OnListChanged(e)
            If e.ListChangedType = ListChangedType.Reset Then ShowCurrent(True)
            If e.ListChangedType = ListChangedType.ItemChanged AndAlso e.NewIndex = Position Then OnCurrentItemChanged(EventArgs.Empty)
            If currentDeleted Then OnPositionChanged(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnCurrentChanged(ByVal e As EventArgs)
            MyBase.OnCurrentChanged(e)
            ShowCurrent(False)
        End Sub

        ''' <summary>
        ''' Shows the current item's values in the bound controls (all of them, or only those that are
        ''' Nothing, which Mono leaves showing the previous item's value); an empty list clears them.
        ''' </summary>
        Private Sub ShowCurrent(ByVal all As Boolean)
            If CurrencyManager Is Nothing OrElse (Current Is Nothing AndAlso Count > 0) Then Return
            Dim props As PropertyDescriptorCollection = CurrencyManager.GetItemProperties()
            For Each b As Binding In CurrencyManager.Bindings
                Dim prop As PropertyDescriptor = props.Find(b.BindingMemberInfo.BindingField, True)
                If prop IsNot Nothing AndAlso (Count = 0 OrElse prop.GetValue(Current) Is Nothing) Then
                    If TypeOf b.Control Is ListControl Then
                        CType(b.Control, ListControl).SelectedIndex = -1
                    Else
                        TypeDescriptor.GetProperties(b.Control).Find(b.PropertyName, True).SetValue(b.Control, Nothing)
                    End If
                ElseIf all Then
                    b.ReadValue()
                End If
            Next
        End Sub

        ''' <summary>The added item becomes the current one, as on .NET.</summary>
        Public Overrides Function AddNew() As Object
            Dim item As Object = MyBase.AddNew()
            Position = IndexOf(item)
            Return item
        End Function

        Private ReadOnly Property ListSource As Object
            Get
                Return MyBase.DataSource
            End Get
        End Property

        Private Sub ParentCurrentChanged(ByVal sender As Object, ByVal e As EventArgs)
            ShowList()
        End Sub

        Private Sub ParentListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            ShowList()
        End Sub

        Private Sub ShowList()
            Dim list As Object = _source
            If _member <> String.Empty AndAlso _source IsNot Nothing Then
                Dim parent As WICBindingSource = TryCast(_source, WICBindingSource)
                Dim props As PropertyDescriptorCollection = If(TypeOf _source Is Type, TypeDescriptor.GetProperties(CType(_source, Type)),
                    ListBindingHelper.GetListItemProperties(If(parent Is Nothing, _source, parent.ListSource)))
                Dim item As Object = If(parent Is Nothing, Nothing, parent.Current)
                list = If(item Is Nothing, Activator.CreateInstance(props(_member).PropertyType), props(_member).GetValue(item))
            End If
            If list Is MyBase.DataSource Then Return
            ' Mono reads the bound values at the old position before it moves into the new list's range.
            If TypeOf list Is IList AndAlso Position >= CType(list, IList).Count Then Position = 0
            MyBase.DataSource = list
            If Count > 0 Then Position = 0
        End Sub
    End Class

    ''' <summary>
    ''' A binding that writes the control's value to its source as soon as it changes. Mono's constructor
    ''' drops formattingEnabled, so it is set again: a value the source cannot take is then reported
    ''' through BindingComplete, as on .NET, instead of thrown.
    ''' </summary>
    Public Class WicBinding : Inherits Binding
        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String, ByVal formattingEnabled As Boolean)
            MyBase.New(propertyName, dataSource, dataMember, formattingEnabled, DataSourceUpdateMode.OnPropertyChanged)
            Me.FormattingEnabled = formattingEnabled
        End Sub
    End Class

    ''' <summary>
    ''' A combo box that shows MyList (every item, so a stored value no longer offered still shows) while
    ''' read-only and offers MyActiveList while editable.
    ''' </summary>
    Public Class WICComboBox : Inherits ComboBox
        Private _myList As Object
        Private _myActiveList As Object
        Private _readOnly As Boolean

        Private ReadOnly _bindings As New List(Of Binding)

        Public Property AllowNull As Boolean
        Public Property Type As AcceptedType

        Public Sub New()
            AddHandler DataBindings.CollectionChanged, AddressOf BindingsChanged
        End Sub

        ''' <summary>Mono leaves a removed binding listening to the control: it must no longer write to its source.</summary>
        Private Sub BindingsChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
            For Each removed As Binding In _bindings.Except(DataBindings.Cast(Of Binding)()).ToList()
                removed.DataSourceUpdateMode = DataSourceUpdateMode.Never
                _bindings.Remove(removed)
            Next
            _bindings.AddRange(DataBindings.Cast(Of Binding)().Except(_bindings).ToList())
        End Sub

        Public Property MyList As Object
            Get
                Return _myList
            End Get
            Set(ByVal value As Object)
                _myList = value
                ShowList()
            End Set
        End Property

        Public Property MyActiveList As Object
            Get
                Return _myActiveList
            End Get
            Set(ByVal value As Object)
                _myActiveList = value
                ShowList()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                _readOnly = value
                Enabled = Not value
                ShowList()
            End Set
        End Property

        ''' <summary>Swaps the list without writing to the bound source, then shows the bound value again.</summary>
        Private Sub ShowList()
            Dim list As Object = If(_readOnly OrElse _myActiveList Is Nothing, _myList, _myActiveList)
            If list Is DataSource Then Return
            Dim modes As List(Of DataSourceUpdateMode) = DataBindings.Cast(Of Binding)().Select(Function(b) b.DataSourceUpdateMode).ToList()
            For Each b As Binding In DataBindings
                b.DataSourceUpdateMode = DataSourceUpdateMode.Never
            Next
            DataSource = list
            For i As Integer = 0 To modes.Count - 1
                DataBindings(i).ReadValue()
                DataBindings(i).DataSourceUpdateMode = modes(i)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A checked list filled by SetBindingSource: each item shows its DisplayMember and is checked when its
    ''' ValueMember equals the CheckedMember of a checked entry. Checks made by binding, or while
    ''' read-only, raise no ItemCheck.
    ''' </summary>
    Public Class WICCheckedListBox : Inherits CheckedListBox
        Private _binding As Boolean

        Public Property CheckedMember As String
        Public Property ValueMemberOnSelected As String
        Public Property DisplayMemberOnSelected As String
        Public Property [ReadOnly] As Boolean

        Public Sub SetBindingSource(Of TItem, TChecked)(ByVal listItems As IList(Of TItem), ByVal checkedItems As IList(Of TChecked))
            _binding = True
            Try
                Items.Clear()
                For Each item As TItem In listItems
                    Dim value As Object = MemberValue(item, ValueMember)
                    Items.Add(item, checkedItems.Any(Function(c) Equals(MemberValue(c, CheckedMember), value)))
                Next
                ' Mono draws the last item added unchecked until the list is painted again.
                Invalidate()
            Finally
                _binding = False
            End Try
        End Sub

        Private Shared Function MemberValue(ByVal item As Object, ByVal member As String) As Object
            If String.IsNullOrEmpty(member) Then Return item
            Return TypeDescriptor.GetProperties(item)(member).GetValue(item)
        End Function

        Protected Overrides Sub OnItemCheck(ByVal ice As ItemCheckEventArgs)
            If _binding Then Return
            If [ReadOnly] Then
                ice.NewValue = ice.CurrentValue
                Return
            End If
            MyBase.OnItemCheck(ice)
        End Sub
    End Class

    ''' <summary>
    ''' Extends labels and text boxes with the properties the designer sets; Required shows a label in
    ''' bold while its field must be filled.
    ''' </summary>
    <ProvideProperty("Required", GetType(Windows.Forms.Control)), ProvideProperty("NeverResize", GetType(Windows.Forms.Control)),
     ProvideProperty("CanBeNegative", GetType(Windows.Forms.Control)), ProvideProperty("IntegerLength", GetType(Windows.Forms.Control)),
     ProvideProperty("ValueType", GetType(Windows.Forms.Control))>
    Public Class WICExtender : Inherits Component : Implements IExtenderProvider
        Private ReadOnly _values As New Dictionary(Of String, Object)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Function CanExtend(ByVal extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf extendee Is Windows.Forms.Control
        End Function

        Private Function GetSetting(Of T)(ByVal control As Windows.Forms.Control, ByVal name As String) As T
            Dim value As Object = Nothing
            If _values.TryGetValue(control.Name & "." & name, value) Then Return CType(value, T)
            Return Nothing
        End Function

        Private Sub SetSetting(ByVal control As Windows.Forms.Control, ByVal name As String, ByVal value As Object)
            _values(control.Name & "." & name) = value
        End Sub

        Public Function GetRequired(ByVal control As Windows.Forms.Control) As Boolean
            Return GetSetting(Of Boolean)(control, "Required")
        End Function

        Public Sub SetRequired(ByVal control As Windows.Forms.Control, ByVal value As Boolean)
            SetSetting(control, "Required", value)
            control.Font = New Font(control.Font, If(value, FontStyle.Bold, FontStyle.Regular))
        End Sub

        Public Function GetNeverResize(ByVal control As Windows.Forms.Control) As Boolean
            Return GetSetting(Of Boolean)(control, "NeverResize")
        End Function

        Public Sub SetNeverResize(ByVal control As Windows.Forms.Control, ByVal value As Boolean)
            SetSetting(control, "NeverResize", value)
        End Sub

        Public Function GetCanBeNegative(ByVal control As Windows.Forms.Control) As Boolean
            Return GetSetting(Of Boolean)(control, "CanBeNegative")
        End Function

        Public Sub SetCanBeNegative(ByVal control As Windows.Forms.Control, ByVal value As Boolean)
            SetSetting(control, "CanBeNegative", value)
        End Sub

        Public Function GetIntegerLength(ByVal control As Windows.Forms.Control) As Byte
            Return GetSetting(Of Byte)(control, "IntegerLength")
        End Function

        Public Sub SetIntegerLength(ByVal control As Windows.Forms.Control, ByVal value As Byte)
            SetSetting(control, "IntegerLength", value)
        End Sub

        Public Function GetValueType(ByVal control As Windows.Forms.Control) As AcceptedType
            Return GetSetting(Of AcceptedType)(control, "ValueType")
        End Function

        Public Sub SetValueType(ByVal control As Windows.Forms.Control, ByVal value As AcceptedType)
            SetSetting(control, "ValueType", value)
        End Sub
    End Class
End Namespace
