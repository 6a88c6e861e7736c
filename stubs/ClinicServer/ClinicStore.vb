' Stand-in for the clinic application server's database: every table lives in one plain XML file,
' clinic-data.xml, read on each request and written back when a family is saved.
Imports System.Reflection
Imports TALMEBEX.BFPCController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.LoginController.Interface.BusinessEntities
Imports TALMEBEX.OperationController.Interface.BusinessEntities
Imports TALMEBEX.UIOutputImageController.Interface.BusinessEntities

Namespace TALMEBEX.ClinicServer

    ''' <summary>The data file's contents.</summary>
    Public Class ClinicData
        Public Property User As cUserApplicationSetting
        Public Property Families As New ClientList(Of cBenefitFamily)
        Public Property Counselors As New ClientList(Of cBFPCReadOnly)
        Public Property Topics As New ClientList(Of cBFPCDocType)
        Public Property CodeTypes As New ClientList(Of cCodeType)
        Public Property ErrorMessages As New ClientList(Of cErrorMessage)
        Public Property SerializedItems As New ClientList(Of cSerializedInventoryItemReadOnly)
        Public Property InventoryCategories As New ClientList(Of cNonSerializedInventoryCategoryReadonly)
        Public Property Images As New ClientList(Of cUIOutputImage)
    End Class

    ''' <summary>
    ''' Reads and writes the data file. An element stands for an object: its attributes are the
    ''' object's plain values and its child elements its objects and lists, all by property name.
    ''' </summary>
    Public Class ClinicStore
        Public ReadOnly Property Path As String

        Public Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        Public Function Load() As ClinicData
            Return CType(Read(XElement.Load(Path), GetType(ClinicData)), ClinicData)
        End Function

        ''' <summary>
        ''' Writes the family over its stored copy. New records get insert stamps and new or changed ones
        ''' modified stamps; contacts and topics left out of the lists are deleted. A contact without a
        ''' counselor or contact type is refused, as required columns would be, and the file is left as it was.
        ''' </summary>
        Public Sub SaveFamily(ByVal family As cBenefitFamily, ByVal userName As String)
            Dim data As ClinicData = Load()
            For Each contact As cBFPCContact In Records(family).OfType(Of cBFPCContact)()
                If contact.BFPC_ID = Guid.Empty Then Throw New InvalidOperationException(Required(data, "Peer Counselor"))
                If String.IsNullOrEmpty(contact.ContactTypeCd) Then Throw New InvalidOperationException(Required(data, "Type of Contact"))
            Next
            Dim index As Integer = data.Families.IndexOf(data.Families.First(Function(f) f.ID = family.ID))
            Dim stored As Dictionary(Of Guid, TrackableEntity) = Records(data.Families(index)).ToDictionary(Function(r) r.ID)
            Dim now As DateTimeOffset = DateTimeOffset.Now
            For Each record As TrackableEntity In Records(family)
                Dim old As TrackableEntity = Nothing
                If Not stored.TryGetValue(record.ID, old) Then
                    record.InsertDt = now
                    record.InsertUserName = userName
                End If
                If old Is Nothing OrElse Write("r", old).Attributes().Select(Function(a) a.ToString()).SequenceEqual(Write("r", record).Attributes().Select(Function(a) a.ToString())) = False Then
                    record.ModifiedDt = now
                    record.ModifiedUserName = userName
                End If
            Next
            data.Families(index) = family
            Write("ClinicData", data).Save(Path)
        End Sub

        Private Shared Function Required(ByVal data As ClinicData, ByVal field As String) As String
            Return String.Format(data.ErrorMessages.First(Function(m) m.ErrorNr = 9001).PublicErrorDc, field)
        End Function

        ''' <summary>The family's pregnancies, contacts and topic rows.</summary>
        Private Shared Iterator Function Records(ByVal family As cBenefitFamily) As IEnumerable(Of TrackableEntity)
            For Each participant As cParticipant In family.CurrentParticipants
                For Each pregnancy As cPregnancy In participant.cPregnancyList
                    Yield pregnancy
                    For Each contact As cBFPCContact In pregnancy.cBFPCContactList
                        Yield contact
                        For Each topic As cBFPCDocumentation In contact.cBFPCDocumentationList
                            Yield topic
                        Next
                    Next
                Next
            Next
        End Function

        ''' <summary>The properties kept in the file: the public read-write ones, but for plain objects and those marked XmlIgnore.</summary>
        Private Shared Function Stored(ByVal type As Type) As IEnumerable(Of PropertyInfo)
            Return type.GetProperties().Where(Function(p) p.GetSetMethod() IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 AndAlso
                p.PropertyType IsNot GetType(Object) AndAlso Not p.IsDefined(GetType(Xml.Serialization.XmlIgnoreAttribute), True))
        End Function

        Private Shared Function IsValue(ByVal type As Type) As Boolean
            Return type.IsValueType OrElse type Is GetType(String) OrElse type Is GetType(Byte())
        End Function

        Private Shared Function Read(ByVal element As XElement, ByVal type As Type) As Object
            Dim obj As Object = Activator.CreateInstance(type)
            For Each attribute As XAttribute In element.Attributes()
                Dim prop As PropertyInfo = type.GetProperty(attribute.Name.LocalName)
                prop.SetValue(obj, Parse(attribute.Value, prop.PropertyType), Nothing)
            Next
            For Each child As XElement In element.Elements()
                Dim prop As PropertyInfo = type.GetProperty(child.Name.LocalName)
                If GetType(IList).IsAssignableFrom(prop.PropertyType) Then
                    Dim list As IList = CType(prop.GetValue(obj, Nothing), IList)
                    For Each item As XElement In child.Elements()
                        list.Add(Read(item, prop.PropertyType.GetGenericArguments()(0)))
                    Next
                Else
                    prop.SetValue(obj, Read(child, prop.PropertyType), Nothing)
                End If
            Next
            If TypeOf obj Is TrackableEntity Then CType(obj, TrackableEntity).MarkSaved()
            Return obj
        End Function

        Private Shared Function Parse(ByVal text As String, ByVal type As Type) As Object
            type = If(Nullable.GetUnderlyingType(type), type)
            If type Is GetType(Byte()) Then Return Convert.FromBase64String(text)
            If type Is GetType(Guid) Then Return Guid.Parse(text)
            If type Is GetType(DateTimeOffset) Then Return DateTimeOffset.Parse(text, CultureInfo.InvariantCulture)
            Return Convert.ChangeType(text, type, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Write(ByVal name As String, ByVal obj As Object) As XElement
            Dim element As New XElement(name)
            For Each prop As PropertyInfo In Stored(obj.GetType())
                Dim value As Object = prop.GetValue(obj, Nothing)
                If value Is Nothing OrElse (prop.PropertyType.IsValueType AndAlso value.Equals(Activator.CreateInstance(prop.PropertyType))) Then Continue For
                If IsValue(prop.PropertyType) Then
                    element.SetAttributeValue(prop.Name, Format(value))
                ElseIf TypeOf value Is IList Then
                    element.Add(New XElement(prop.Name, CType(value, IList).Cast(Of Object)().Select(Function(item) Write(item.GetType().Name, item))))
                Else
                    element.Add(Write(prop.Name, value))
                End If
            Next
            Return element
        End Function

        Private Shared Function Format(ByVal value As Object) As String
            If TypeOf value Is Byte() Then Return Convert.ToBase64String(CType(value, Byte()))
            If TypeOf value Is DateTimeOffset Then Return CType(value, DateTimeOffset).ToString("yyyy-MM-ddTHH:mm:sszzz", CultureInfo.InvariantCulture)
            If TypeOf value Is Date Then Return CType(value, Date).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
