Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace TALMEBEX.UIOutputImageController.Interface.BusinessEntities
    ''' <summary>An image printed on the program's outputs, picked by ImageTypeCd.</summary>
    Public Class cUIOutputImage
        Public Property ImageTypeCd As String
        Public Property OutputImage As Byte()
    End Class
End Namespace

Namespace TALMEBEX.UIOutputImageController.Interface.Services
    Public Interface IUIOutputImageService
        ''' <summary>
        ''' The result is a ClientList, so one image can be picked with FindFirstInTheList and a
        ''' Hashtable whose key is "ImageTypeCd". That comparison is exact and case-sensitive, and
        ''' it gives Nothing when no image has that code.
        ''' </summary>
        Function GetUIOutputImages() As ClientList(Of BusinessEntities.cUIOutputImage)
    End Interface
End Namespace
