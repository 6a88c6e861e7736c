Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.EnterpriseLibrary.Validation

Namespace TALMEBEX.Infrastructure.Interface

    ''' <summary>
    ''' Base of every presenter: the view it drives and the WorkItem that built it.
    ''' </summary>
    Public MustInherit Class Presenter(Of T) : Implements IDisposable
        Public Property View As T

        <ServiceDependency()>
        Public Property WorkItem As WorkItem

        Public Overridable Sub OnViewReady()
        End Sub

        ''' <summary>Takes the view out of the WorkItem, closes it and disposes it (Mono keeps a closed child form).</summary>
        Public Sub CloseView()
            WorkItem.SmartParts.Remove(View)
            WorkItem.Items.Remove(View)
            CType(CObj(View), Form).Close()
            CType(CObj(View), Form).Dispose()
        End Sub

        ''' <summary>The presenter leaves the WorkItem, so it no longer receives events.</summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            WorkItem.Items.Remove(Me)
        End Sub
    End Class

    Public Interface IUnitAccess
        ReadOnly Property CanAdd As Boolean
        ReadOnly Property CanEdit As Boolean
        ReadOnly Property CanDelete As Boolean
    End Interface

    ''' <summary>
    ''' A validation result whose Message is an error-message number; Parameters are the field names
    ''' that fill the message's {0}, {1} placeholders.
    ''' </summary>
    Public Class WICValidationResult : Inherits ValidationResult
        Public ReadOnly Property Parameters As String()

        Public Sub New(ByVal fieldNames As List(Of String), ByVal messageNumber As String, ByVal target As Object, ByVal key As String, ByVal tag As String, ByVal nestedValidationResults As IEnumerable(Of ValidationResult))
            MyBase.New(messageNumber, target, key, tag, nestedValidationResults)
            Parameters = fieldNames.ToArray()
        End Sub
    End Class

    Public Module WICExtensions
        <System.Runtime.CompilerServices.Extension()>
        Public Function IsEqual(ByVal value As String, ByVal other As String) As Boolean
            Return String.Equals(value, other, StringComparison.OrdinalIgnoreCase)
        End Function
    End Module
End Namespace

Namespace TALMEBEX.Infrastructure.Interface.Services
    ''' <summary>Translates entities between layers; the presenters take it at construction.</summary>
    Public Interface IEntityTranslatorService
    End Interface

    Public Class EntityTranslatorService : Implements IEntityTranslatorService
    End Class
End Namespace
