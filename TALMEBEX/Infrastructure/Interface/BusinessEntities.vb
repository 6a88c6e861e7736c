Imports System.Runtime.CompilerServices

Namespace TALMEBEX.Infrastructure.Interface.BusinessEntities

    ''' <summary>
    ''' The list every entity collection is held in and every BindingSource binds to.
    ''' </summary>
    Public Class ClientList(Of T) : Inherits BindingList(Of T)

        ''' <summary>Reorders the list in place by the named property; Nothing sorts first.</summary>
        Public Sub SortList(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(T))(propertyName)
            Dim sorted As List(Of T) = Items.OrderBy(Function(item) prop.GetValue(item), Comparer(Of Object).Default).ToList()
            If direction = ListSortDirection.Descending Then sorted.Reverse()
            For i As Integer = 0 To sorted.Count - 1
                Items(i) = sorted(i)
            Next
            ResetBindings()
        End Sub

        ''' <summary>Adds to resultList every item whose properties equal all the values in conditions.</summary>
        Public Sub FindIntheList(ByVal conditions As Hashtable, ByVal resultList As ClientList(Of T))
            resultList.AddRange(Items.Where(Function(item) Matches(item, conditions)).ToList())
        End Sub

        Public Function FindFirstInTheList(ByVal conditions As Hashtable) As T
            Return Items.FirstOrDefault(Function(item) Matches(item, conditions))
        End Function

        Public Sub AddRange(ByVal values As IEnumerable(Of T))
            For Each value As T In values
                Add(value)
            Next
        End Sub

        Private Shared Function Matches(ByVal item As T, ByVal conditions As Hashtable) As Boolean
            Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(T))
            Return conditions.Keys.Cast(Of String)().All(Function(name) Equals(props(name).GetValue(item), conditions(name)))
        End Function
    End Class

    ''' <summary>The pages, lines and drawn objects of a printout built ahead of printing.</summary>
    Public Class PrintSystemHelper

        Public Class PrintJob
            Public Property Pages As New List(Of PrintPage)
        End Class

        Public Class PrintPage
            Public ReadOnly Property Lines As List(Of PrintLine)

            Public Sub New(ByVal lines As List(Of PrintLine))
                Me.Lines = lines
            End Sub
        End Class

        Public Class PrintLine
            Public ReadOnly Property Items As New List(Of PrintObject)

            Public Sub New()
            End Sub

            Public Sub New(ByVal item As PrintObject)
                Add(item)
            End Sub

            Public Sub Add(ByVal item As PrintObject)
                Items.Add(item)
            End Sub
        End Class

        ''' <summary>A text drawn at X inches from the page's left edge.</summary>
        Public Class PrintObject
            Public ReadOnly Property Text As String
            Public ReadOnly Property Font As Font
            Public ReadOnly Property Brush As Brush
            Public ReadOnly Property X As Single

            Public Sub New(ByVal text As String, ByVal font As Font, ByVal brush As Brush, ByVal x As Single)
                Me.Text = text
                Me.Font = font
                Me.Brush = brush
                Me.X = x
            End Sub

            Public Overridable ReadOnly Property IsLine As Boolean
                Get
                    Return False
                End Get
            End Property
        End Class

        ''' <summary>A horizontal rule from X to X2 points.</summary>
        Public Class PrintObjectLine : Inherits PrintObject
            Public ReadOnly Property Pen As Pen
            Public ReadOnly Property X2 As Single

            Public Sub New(ByVal pen As Pen, ByVal x As Single, ByVal x2 As Single)
                MyBase.New(Nothing, Nothing, Nothing, x)
                Me.Pen = pen
                Me.X2 = x2
            End Sub

            Public Overrides ReadOnly Property IsLine As Boolean
                Get
                    Return True
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Breaks text at its line breaks, then into chunks of at most length characters; an empty
        ''' text gives one empty chunk.
        ''' </summary>
        Public Shared Function SplitStringByLengthAndCRLF(ByVal text As String, ByVal length As Integer) As List(Of String)
            Dim chunks As New List(Of String)
            For Each part As String In If(text, String.Empty).Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
                Do
                    chunks.Add(part.Substring(0, Math.Min(length, part.Length)))
                    part = part.Substring(Math.Min(length, part.Length))
                Loop While part.Length > 0
            Next
            Return chunks
        End Function
    End Class
End Namespace

Namespace TALMEBEX.Infrastructure.Interface.TrackableObject

    ''' <summary>
    ''' Base of the entities the panel edits and the server stores: change notification, whether the
    ''' record is new, and the insert and modified stamps the server sets on save.
    ''' </summary>
    Public MustInherit Class TrackableEntity : Implements INotifyPropertyChanged
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private ReadOnly _values As New Dictionary(Of String, Object)
        Private _isNew As Boolean

        Protected Sub New(ByVal isNew As Boolean)
            _isNew = isNew
            If isNew Then
                ID = Guid.NewGuid()
                InsertDt = DateTimeOffset.Now
            End If
        End Sub

        Protected Function GetValue(Of TValue)(<CallerMemberName()> Optional ByVal name As String = Nothing) As TValue
            Dim value As Object = Nothing
            If _values.TryGetValue(name, value) Then Return CType(value, TValue)
            Return Nothing
        End Function

        Protected Sub SetValue(Of TValue)(ByVal value As TValue, <CallerMemberName()> Optional ByVal name As String = Nothing)
            If Equals(GetValue(Of TValue)(name), value) Then Return
            _values(name) = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub

        Public Property ID As Guid
            Get
                Return GetValue(Of Guid)()
            End Get
            Set(ByVal value As Guid)
                SetValue(value)
            End Set
        End Property

        Public ReadOnly Property isNew As Boolean
            Get
                Return _isNew
            End Get
        End Property

        Public Property InsertDt As DateTimeOffset
        Public Property InsertUserName As String
        Public Property ModifiedDt As DateTimeOffset
        Public Property ModifiedUserName As String

        Public ReadOnly Property LocalModifiedDate As String
            Get
                Return If(ModifiedDt = DateTimeOffset.MinValue, String.Empty, ModifiedDt.ToLocalTime().ToString("MM/dd/yyyy"))
            End Get
        End Property

        ''' <summary>Called by the store once the record is loaded or saved: it is no longer new.</summary>
        Public Overridable Sub MarkSaved()
            _isNew = False
        End Sub
    End Class
End Namespace
