Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.TrackableObject

Namespace TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>A benefit family: its address, phone, local agency, BF PC and participants.</summary>
    Public Class cBenefitFamily
        ''' <summary>
        ''' Plain auto-properties. Unlike the trackable entities below, they do not go through
        ''' GetValue or SetValue.
        ''' </summary>
        Public Property ID As Guid
        Public Property FFFamilyID As Integer
        Public Property LocalAgencyId As Guid
        ''' <summary>
        ''' Nullable, so a family can carry no BF PC ID.
        ''' </summary>
        Public Property BFPC_ID As Guid?
        Public Property HomePhoneAreaCd As String
        Public Property HomePhoneNr As String
        Public Property AllowCallIn As Boolean?
        Public Property CurrentMailingAddress As cFamilyAddress
        Public Property CurrentPhysicalAddress As cFamilyAddress
        ''' <summary>
        ''' Starts as an empty list, so a new family enumerates no participants rather than Nothing.
        ''' </summary>
        Public Property CurrentParticipants As New ClientList(Of cParticipant)

        ''' <summary>"(555) 123-4567" for a seven-digit number; other numbers follow the area code as stored.</summary>
        Public ReadOnly Property FormattedHomePhoneNumber As String
            Get
                ' A Nothing number becomes empty, and spaces are trimmed before the length test.
                Dim number As String = If(HomePhoneNr, String.Empty).Trim()
                ' "5551234" becomes "555-1234". Numbers of any other length are kept as they are,
                ' and the area code is inserted as stored, so Nothing gives "() ".
                If number.Length = 7 Then number = number.Substring(0, 3) & "-" & number.Substring(3)
                Return "(" & HomePhoneAreaCd & ") " & number
            End Get
        End Property
    End Class

    Public Class cFamilyAddress
        Public Property StreetAddrLine1 As String
        Public Property StreetAddrLine2 As String
        Public Property Apartment As String
        Public Property POBox As String
        Public Property City As String
        Public Property State As String
        Public Property ZipCode As String
        Public Property ZipPlus4 As String
    End Class

    Public Class cFamilyMember
        Public Property ID As Guid
        Public Property FirstName As String
        Public Property MiddleName As String
        Public Property LastName As String
        Public Property LastNameSuffix As String
        Public Property BirthDtDate As Date?

        ''' <summary>First, middle and last name and suffix, the blank ones left out.</summary>
        Public ReadOnly Property FullNameFirstNameFirst As String
            Get
                ' Blank or Nothing parts are skipped, so the names "Ann", Nothing, "Lee" and ""
                ' give "Ann Lee" with single spaces.
                Return String.Join(" ", New String() {FirstName, MiddleName, LastName, LastNameSuffix}.Where(Function(part) Not String.IsNullOrWhiteSpace(part)))
            End Get
        End Property

        ''' <summary>Whole months since the birth date.</summary>
        Public ReadOnly Property AgeInMonths As Integer
            Get
                ' Without a birth date the age is 0 months.
                If Not BirthDtDate.HasValue Then Return 0
                Dim born As Date = BirthDtDate.Value
                ' Calendar months between the two dates, less one if today's day of month is
                ' before the birth day. Born on the 15th of March, today the 10th of May a year
                ' later: 12 + 5 - 3 = 14, and 10 < 15, so 13.
                Dim months As Integer = (Date.Today.Year - born.Year) * 12 + Date.Today.Month - born.Month
                Return If(Date.Today.Day < born.Day, months - 1, months)
            End Get
        End Property

        ''' <summary>Years from two years of age, months before that; empty without a birth date.</summary>
        Public ReadOnly Property Age As String
            Get
                If Not BirthDtDate.HasValue Then Return String.Empty
                ' 23 months gives "23 Months". From 24 months on, whole years are used: 24 gives
                ' "2 Years", and 35 also gives "2 Years".
                Return If(AgeInMonths >= 24, (AgeInMonths \ 12) & " Years", AgeInMonths & " Months")
            End Get
        End Property

        ''' <summary>Months and days since the birth date, as an infant's age is given.</summary>
        Public ReadOnly Property AgeForInfant As String
            Get
                If Not BirthDtDate.HasValue Then Return String.Empty
                ' The days are counted from the last monthly anniversary. Born on the 15th, today
                ' the 10th two months later: AgeInMonths is 1, the anniversary is the 15th of the
                ' previous month, and the result is "1 Mos 25 Days" when that month has 30 days.
                Return AgeInMonths & " Mos " & (Date.Today - BirthDtDate.Value.AddMonths(AgeInMonths)).Days & " Days"
            End Get
        End Property
    End Class

    ''' <summary>A family member who is a WIC participant; the category follows from the participant type code.</summary>
    Public Class cParticipant : Inherits cFamilyMember
        ''' <summary>
        ''' A new participant starts with an empty type, so Category gives "NA" and every Is*
        ''' property is False.
        ''' </summary>
        Public Property CurrentParticipantType As New cParticipantType
        Public Property WICStatus As String
        Public Property CertEndDt As Date?
        Public Property LastBenefitDt As Date?
        Public Property BFDescription As String
        Public Property FarmersMarketInd As Boolean
        Public Property FosterChildInd As Boolean
        Public Property HighRiskInd As Boolean
        Public Property SpecialNeedsInd As Boolean
        Public Property InterpreterInd As Boolean
        Public Property BloodWorkInd As Boolean
        Public Property MiscarriageInd As Boolean
        Public Property CurrentAnthro As cAnthropometric
        Public Property CurrentBirthAnthro As cAnthropometric
        Public Property cPregnancyList As New ClientList(Of cPregnancy)
        Public Property cSerializedInventoryItemHistoryList As New ClientList(Of cSerializedInventoryItemHistory)

        ''' <summary>
        ''' The code trimmed and upper-cased, so " p " counts as pregnant. Nothing becomes "", which
        ''' matches no category.
        ''' </summary>
        Private ReadOnly Property TypeCd As String
            Get
                Return If(CurrentParticipantType.ParticipantTypeCD, String.Empty).Trim().ToUpper()
            End Get
        End Property

        Public ReadOnly Property IsPregnant As Boolean
            Get
                Return TypeCd = "P"
            End Get
        End Property

        Public ReadOnly Property IsBreastfeeding As Boolean
            Get
                Return TypeCd = "B"
            End Get
        End Property

        Public ReadOnly Property IsNotBreastfeeding As Boolean
            Get
                Return TypeCd = "N"
            End Get
        End Property

        Public ReadOnly Property IsInfant As Boolean
            Get
                Return TypeCd = "I"
            End Get
        End Property

        Public ReadOnly Property IsChild As Boolean
            Get
                Return TypeCd = "C"
            End Get
        End Property

        ''' <summary>A breast pump was issued in one of her pregnancies.</summary>
        Public ReadOnly Property BreastPumpInd As Boolean
            Get
                ' True when any pregnancy holds at least one breast pump record. It is computed on
                ' each read and has no setter.
                Return cPregnancyList.Any(Function(p) p.cBreastPumpList.Count > 0)
            End Get
        End Property
    End Class

    Public Class cParticipantType
        Public Property ParticipantTypeCD As String

        Public ReadOnly Property Category As String
            Get
                Select Case If(ParticipantTypeCD, String.Empty).Trim().ToUpper()
                    Case "P" : Return "Pregnant"
                    Case "B" : Return "Breastfeeding"
                    Case "N" : Return "Not Breastfeeding"
                    Case "I" : Return "Infant"
                    Case "C" : Return "Child"
                End Select
                Return "NA"
            End Get
        End Property
    End Class

    ''' <summary>A weight and gestation record; weights are in pounds.</summary>
    Public Class cAnthropometric
        Public Property WeightLBS As Decimal?
        Public Property WeeksGestationNr As Integer?
        Public Property DiagnosedWeeksGestationNr As Integer?

        Public ReadOnly Property WeeksGestationString As String
            Get
                ' "NA" when no weeks of gestation are recorded.
                Return If(WeeksGestationNr.HasValue, WeeksGestationNr.Value.ToString(), "NA")
            End Get
        End Property

        Public ReadOnly Property DiagnosedWeeksGestationString As String
            Get
                Return If(DiagnosedWeeksGestationNr.HasValue, DiagnosedWeeksGestationNr.Value.ToString(), "NA")
            End Get
        End Property

        ''' <summary>
        ''' Pounds as pounds and ounces; up to 36 months of age (ageLimited) ounces are kept to the
        ''' nearest eighth, as a fraction, otherwise to the nearest whole ounce.
        ''' For example 7.5390625 gives "7 lbs 8 5/8 oz", or "7-8 5/8" without the label.
        ''' </summary>
        Public Shared Function convertDecimaltoFractionWithLabel(ByVal withLabel As Boolean, ByVal pounds As Decimal, ByVal ageLimited As Boolean) As String
            ' Number of steps per ounce: eighths when ageLimited, whole ounces otherwise.
            Dim steps As Integer = If(ageLimited, 8, 1)
            ' Rounds once, to a whole number of steps. 7.5390625 lbs times 128 is exactly 965
            ' eighth-ounces. Without ageLimited, 7.5390625 times 16 is 120.625, which rounds to
            ' 121 ounces and gives "7 lbs 9 oz".
            Dim totalSteps As Integer = CInt(Math.Round(pounds * 16 * steps, MidpointRounding.AwayFromZero))
            ' Splitting after rounding carries into pounds. For example, 7.999 lbs in whole ounces
            ' rounds to 128 and gives "8 lbs 0 oz", never "16 oz".
            Dim lbs As Integer = totalSteps \ (16 * steps)
            ' 965 Mod 128 = 69 eighths. 69 \ 8 = 8 whole ounces, with 5 eighths left over.
            Dim ounceSteps As Integer = totalSteps Mod (16 * steps)
            Dim ounces As String = (ounceSteps \ steps).ToString()
            Dim eighths As Integer = ounceSteps Mod steps
            If eighths > 0 Then
                Dim denominator As Integer = 8
                ' Reduces the fraction: 4/8 becomes 2/4 and then 1/2, and 6/8 becomes 3/4. The
                ' loop ends because the remainder is between 1 and 7. When there is no remainder,
                ' no fraction is written.
                Do While eighths Mod 2 = 0
                    eighths \= 2
                    denominator \= 2
                Loop
                ounces &= " " & eighths & "/" & denominator
            End If
            ' With the label: "7 lbs 8 5/8 oz"; without it: "7-8 5/8".
            Return If(withLabel, lbs & " lbs " & ounces & " oz", lbs & "-" & ounces)
        End Function
    End Class

    Public Class cSerializedInventoryItemHistory
        Public Property ID As Guid
        Public Property SII_ID As Guid
    End Class

    Public Class cInfantBorn
        Public Property Preg_ID As Guid
        Public Property InfantFullName As String
    End Class

    Public Class cBreastPump
        Public Property ID As Guid
        Public Property RecordedDt As DateTimeOffset
        Public Property SIIHIssued_ID As Guid?
        Public Property cBFSupplyList As New ClientList(Of cBFSupply)
    End Class

    Public Class cBFSupply
        Public Property NSIT_ID As Guid
    End Class

    ''' <summary>A pregnancy with its BF PC dates, contacts, infants born and breast pumps.</summary>
    Public Class cPregnancy : Inherits TrackableEntity
        ''' <summary>
        ''' Set only in MarkSaved, and Nothing until MarkSaved first runs.
        ''' </summary>
        Private _nextContactAsSaved As DateTimeOffset?

        Public Sub New()
            ' Passes False as the isNew argument of the TrackableEntity constructor.
            MyBase.New(False)
        End Sub

        Public Property EffectiveDt As DateTimeOffset
        Public Property LastMenstrualPeriod As Date?
        Public Property ExpectedDeliveryDt As Date?
        Public Property ActualDeliveryDt As Date?
        Public Property cBFPCContactList As New ClientList(Of cBFPCContact)
        ''' <summary>
        ''' ReadOnly, so the list object cannot be replaced; only its contents change.
        ''' </summary>
        Public ReadOnly Property cBFPCContactDeletedList As New ClientList(Of cBFPCContact)
        Public Property cInfantBornList As New ClientList(Of cInfantBorn)
        Public Property cBreastPumpList As New ClientList(Of cBreastPump)

        ''' <summary>
        ''' Stored through the base class's GetValue and SetValue, unlike the auto-properties above.
        ''' </summary>
        Public Property BFPCExitDt As DateTimeOffset?
            Get
                Return GetValue(Of DateTimeOffset?)()
            End Get
            Set(ByVal value As DateTimeOffset?)
                SetValue(value)
            End Set
        End Property

        Public Property BFPCNextContactDt As DateTimeOffset?
            Get
                Return GetValue(Of DateTimeOffset?)()
            End Get
            Set(ByVal value As DateTimeOffset?)
                SetValue(value)
            End Set
        End Property

        ''' <summary>The next contact date as last loaded or saved.</summary>
        Public ReadOnly Property BFPCNextContactDtAsSaved As DateTimeOffset?
            Get
                Return _nextContactAsSaved
            End Get
        End Property

        Public ReadOnly Property EffectiveDtstring As String
            Get
                Return EffectiveDt.ToString("MM/dd/yyyy")
            End Get
        End Property

        ''' <summary>
        ''' The base class is marked first, then the current next-contact date is copied.
        ''' BFPCNextContactDtAsSaved then matches BFPCNextContactDt until the date is edited again.
        ''' </summary>
        Public Overrides Sub MarkSaved()
            MyBase.MarkSaved()
            _nextContactAsSaved = BFPCNextContactDt
        End Sub
    End Class

    ''' <summary>One BF PC contact of a pregnancy and the topics documented in it.</summary>
    Public Class cBFPCContact : Inherits TrackableEntity
        Public Sub New()
            MyBase.New(False)
        End Sub

        ''' <summary>
        ''' Passes isNew to TrackableEntity; the parameterless constructor passes False.
        ''' </summary>
        Public Sub New(ByVal isNew As Boolean)
            MyBase.New(isNew)
        End Sub

        Public Property Preg_ID As Guid
        ''' <summary>
        ''' Typed Object, so any value can be bound to it.
        ''' </summary>
        Public Property BFPCName As Object
        Public Property cBFPCDocumentationList As New ClientList(Of cBFPCDocumentation)
        Public ReadOnly Property cBFPCDocumentationDeletedList As New ClientList(Of cBFPCDocumentation)
        ''' <summary>
        ''' ReadOnly: the ArrayList instance is fixed, and callers fill or clear it.
        ''' </summary>
        Public ReadOnly Property BFTopics As New ArrayList

        Public Property ContactDt As DateTimeOffset
            Get
                Return GetValue(Of DateTimeOffset)()
            End Get
            Set(ByVal value As DateTimeOffset)
                SetValue(value)
            End Set
        End Property

        Public Property BFPC_ID As Guid
            Get
                Return GetValue(Of Guid)()
            End Get
            Set(ByVal value As Guid)
                SetValue(value)
            End Set
        End Property

        Public Property ContactTypeCd As String
            Get
                Return GetValue(Of String)()
            End Get
            Set(ByVal value As String)
                SetValue(value)
            End Set
        End Property

        Public Property Notes As String
            Get
                Return GetValue(Of String)()
            End Get
            Set(ByVal value As String)
                SetValue(value)
            End Set
        End Property

        ''' <summary>
        ''' Notes, but never Nothing: empty text in its place.
        ''' </summary>
        Public ReadOnly Property NotesNull As String
            Get
                Return If(Notes, String.Empty)
            End Get
        End Property

        Public ReadOnly Property recordedDtstring As String
            Get
                Return ContactDt.ToString("MM/dd/yyyy")
            End Get
        End Property
    End Class

    ''' <summary>A topic documented in a contact.</summary>
    Public Class cBFPCDocumentation : Inherits TrackableEntity
        Public Sub New()
            MyBase.New(False)
        End Sub

        ''' <summary>
        ''' Sets the contact and topic IDs as plain properties, after the base constructor has run
        ''' with isNew.
        ''' </summary>
        Public Sub New(ByVal isNew As Boolean, ByVal contactId As Guid, ByVal topicId As Guid)
            MyBase.New(isNew)
            BFPCC_ID = contactId
            BFPCT_ID = topicId
        End Sub

        Public Property BFPCC_ID As Guid
        Public Property BFPCT_ID As Guid

        ''' <summary>The topic's name, shown on the panel; not stored.</summary>
        <Xml.Serialization.XmlIgnore()>
        Public Property NameOfDoc As String
    End Class
End Namespace

Namespace TALMEBEX.ClinicServicesDataModule.Interface.Services
    ''' <summary>The family being worked on, its current participant, and saving and reloading it.</summary>
    Public Interface IClinicServicesDataModuleService
        ReadOnly Property BenefitFamily As BusinessEntities.cBenefitFamily
        ''' <summary>
        ''' Writable. The participant header sets it on every change of selection in
        ''' ShowParticipant.
        ''' </summary>
        Property CurrentParticipant As BusinessEntities.cParticipant
        ReadOnly Property CurrentFamilyMember As BusinessEntities.cFamilyMember
        ''' <summary>Stores the family and loads it again as stored; throws with the reason when the store refuses it.</summary>
        Sub SaveBenefitFamily()
        ''' <summary>Loads the family again as stored.</summary>
        Sub RefreshBenefitFamily()
    End Interface
End Namespace
