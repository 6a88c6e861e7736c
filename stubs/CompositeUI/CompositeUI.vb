' Stand-in for Microsoft.Practices.CompositeUI, Microsoft.Practices.ObjectBuilder and
' Microsoft.Practices.EnterpriseLibrary.Validation, which no registry here serves: a WorkItem with its
' services, state and smart parts, a builder that injects <ServiceDependency()> and <CreateNew()>
' members, and an event broker that joins <EventPublication> events to <EventSubscription> methods.
' Only what the module and its start call.
Imports System.Reflection

Namespace Microsoft.Practices.CompositeUI

    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Parameter)>
    Public Class ServiceDependencyAttribute : Inherits Attribute
    End Class

    Public Class WorkItem
        Public ReadOnly Property Services As New ServiceCollection
        Public ReadOnly Property State As New State
        Public ReadOnly Property Items As ManagedObjectCollection
        Public ReadOnly Property SmartParts As ManagedObjectCollection
        Friend ReadOnly Broker As New EventBroker.Broker

        Public Sub New()
            Items = New ManagedObjectCollection(Me)
            SmartParts = New ManagedObjectCollection(Me)
            Services.Add(Of WorkItem)(Me)
        End Sub

        ''' <summary>Creates an object of the given type, fills its dependencies and wires its events.</summary>
        Friend Function Build(ByVal type As Type) As Object
            Dim ctor As ConstructorInfo = type.GetConstructors().OrderByDescending(Function(c) c.GetParameters().Length).First()
            Dim args As Object() = ctor.GetParameters().Select(Function(p) Resolve(p.ParameterType, p.IsDefined(GetType(ServiceDependencyAttribute), False))).ToArray()
            Dim obj As Object = ctor.Invoke(args)
            Items.Add(obj)
            For Each prop As PropertyInfo In type.GetProperties()
                If prop.IsDefined(GetType(ServiceDependencyAttribute), True) Then
                    prop.SetValue(obj, Resolve(prop.PropertyType, True), Nothing)
                ElseIf prop.IsDefined(GetType(ObjectBuilder.CreateNewAttribute), True) Then
                    prop.SetValue(obj, Build(prop.PropertyType), Nothing)
                End If
            Next
            Return obj
        End Function

        Private Function Resolve(ByVal type As Type, ByVal isService As Boolean) As Object
            If isService Then Return Services.Get(type, True)
            Return Build(type)
        End Function
    End Class

    Public Class ServiceCollection
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Public Sub Add(Of TService)(ByVal serviceInstance As TService)
            ' A second instance added for a type already registered replaces the first here,
            ' unlike CAB, which throws when a service of that type is already in the collection.
            _services(GetType(TService)) = serviceInstance
        End Sub

        Public Function [Get](Of TService)() As TService
            Return CType([Get](GetType(TService), False), TService)
        End Function

        ''' <summary>With ensureExists, a missing service throws instead of giving Nothing.</summary>
        Public Function [Get](Of TService)(ByVal ensureExists As Boolean) As TService
            Return CType([Get](GetType(TService), ensureExists), TService)
        End Function

        Public Function [Get](ByVal serviceType As Type, ByVal ensureExists As Boolean) As Object
            Dim service As Object = Nothing
            If Not _services.TryGetValue(serviceType, service) AndAlso ensureExists Then
                ' A missing service throws InvalidOperationException in this stub, where CAB
                ' throws its own ServiceMissingException.
                Throw New InvalidOperationException("Service " & serviceType.FullName & " is missing.")
            End If
            Return service
        End Function
    End Class

    Public Class State
        Private ReadOnly _values As New Dictionary(Of String, Object)

        Default Public Property Item(ByVal key As String) As Object
            Get
                Dim value As Object = Nothing
                _values.TryGetValue(key, value)
                Return value
            End Get
            Set(ByVal value As Object)
                _values(key) = value
            End Set
        End Property
    End Class

    ''' <summary>Objects held by a WorkItem; each one added is wired to the WorkItem's event broker.</summary>
    Public Class ManagedObjectCollection : Inherits ObjectModel.Collection(Of Object)
        Private ReadOnly _workItem As WorkItem

        Friend Sub New(ByVal workItem As WorkItem)
            _workItem = workItem
        End Sub

        Public Function AddNew(Of TObject)() As TObject
            Dim obj As TObject = CType(_workItem.Build(GetType(TObject)), TObject)
            If Not Me Is _workItem.Items Then Add(obj)
            Return obj
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Object)
            MyBase.InsertItem(index, item)
            If Me Is _workItem.Items Then _workItem.Broker.Register(item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            If Me Is _workItem.Items Then _workItem.Broker.Unregister(Me(index))
            MyBase.RemoveItem(index)
        End Sub
    End Class

    Public Class DataEventArgs(Of TData) : Inherits EventArgs
        Public ReadOnly Property Data As TData

        Public Sub New(ByVal data As TData)
            Me.Data = data
        End Sub
    End Class
End Namespace

Namespace Microsoft.Practices.CompositeUI.SmartParts
    <AttributeUsage(AttributeTargets.Class)>
    Public Class SmartPartAttribute : Inherits Attribute
    End Class
End Namespace

Namespace Microsoft.Practices.CompositeUI.EventBroker
    Public Enum PublicationScope
        [Global]
        WorkItem
        Descendants
    End Enum

    Public Enum ThreadOption
        Publisher
        UserInterface
        Background
    End Enum

    <AttributeUsage(AttributeTargets.Event)>
    Public Class EventPublicationAttribute : Inherits Attribute
        Public ReadOnly Property Topic As String
        Public ReadOnly Property Scope As PublicationScope

        Public Sub New(ByVal topic As String, ByVal scope As PublicationScope)
            Me.Topic = topic
            Me.Scope = scope
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class EventSubscriptionAttribute : Inherits Attribute
        Public ReadOnly Property Topic As String
        ''' <summary>
        ''' Thread is stored but never read, so every subscriber runs on the publisher's thread. CAB
        ''' instead marshals UserInterface subscriptions to the UI thread and runs Background ones
        ''' on a background thread.
        ''' </summary>
        Public Property Thread As ThreadOption

        Public Sub New(ByVal topic As String)
            Me.Topic = topic
        End Sub
    End Class

    ''' <summary>Every published event of a registered object reaches every subscriber of the same topic.</summary>
    Friend Class Broker
        Private ReadOnly _subscribers As New List(Of (Topic As String, Target As Object, Method As MethodInfo))
        Private ReadOnly _publications As New List(Of (Source As Object, Publication As EventInfo, Handler As [Delegate]))

        Friend Sub Register(ByVal obj As Object)
            Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
            For Each method As MethodInfo In obj.GetType().GetMethods(flags)
                For Each subscription As EventSubscriptionAttribute In method.GetCustomAttributes(GetType(EventSubscriptionAttribute), True)
                    _subscribers.Add((subscription.Topic, obj, method))
                Next
            Next
            For Each ev As EventInfo In obj.GetType().GetEvents(flags)
                For Each publication As EventPublicationAttribute In ev.GetCustomAttributes(GetType(EventPublicationAttribute), True)
                    ' The publication's Scope is never read, so a topic reaches only subscribers
                    ' registered with this WorkItem's broker. In CAB a Global publication also
                    ' reaches other WorkItems, and Descendants reaches child WorkItems.
                    Dim handler As [Delegate] = [Delegate].CreateDelegate(ev.EventHandlerType, New Topic(Me, publication.Topic), GetType(Topic).GetMethod("Fire"))
                    ev.AddEventHandler(obj, handler)
                    _publications.Add((obj, ev, handler))
                Next
            Next
        End Sub

        Friend Sub Unregister(ByVal obj As Object)
            _subscribers.RemoveAll(Function(s) s.Target Is obj)
            For Each publication In _publications.Where(Function(p) p.Source Is obj).ToList()
                publication.Publication.RemoveEventHandler(obj, publication.Handler)
                _publications.Remove(publication)
            Next
        End Sub

        Private Class Topic
            Private ReadOnly _broker As Broker
            Private ReadOnly _name As String

            Public Sub New(ByVal broker As Broker, ByVal name As String)
                _broker = broker
                _name = name
            End Sub

            Public Sub Fire(ByVal sender As Object, ByVal e As EventArgs)
                For Each subscriber In _broker._subscribers.Where(Function(s) s.Topic = _name).ToList()
                    Try
                        subscriber.Method.Invoke(subscriber.Target, New Object() {sender, e})
                    Catch ex As TargetInvocationException
                        Global.System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                    End Try
                Next
            End Sub
        End Class
    End Class
End Namespace

Namespace Microsoft.Practices.ObjectBuilder
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Parameter)>
    Public Class CreateNewAttribute : Inherits Attribute
    End Class
End Namespace

Namespace Microsoft.Practices.EnterpriseLibrary.Validation
    Public Class ValidationResult
        Public ReadOnly Property Message As String
        Public ReadOnly Property Target As Object
        Public ReadOnly Property Key As String
        Public ReadOnly Property Tag As String
        Public ReadOnly Property NestedValidationResults As IEnumerable(Of ValidationResult)

        Public Sub New(ByVal message As String, ByVal target As Object, ByVal key As String, ByVal tag As String, ByVal nestedValidationResults As IEnumerable(Of ValidationResult))
            Me.Message = message
            Me.Target = target
            Me.Key = key
            Me.Tag = tag
            Me.NestedValidationResults = nestedValidationResults
        End Sub
    End Class

    Public Class ValidationResults : Implements IEnumerable(Of ValidationResult)
        Private ReadOnly _results As New List(Of ValidationResult)

        Public Sub AddResult(ByVal result As ValidationResult)
            _results.Add(result)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ValidationResult) Implements IEnumerable(Of ValidationResult).GetEnumerator
            Return _results.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace
