Namespace TALMEBEX.Infrastructure.Control

    ''' <summary>
    ''' A date picker that can be blank (CanBeNull) and binds as Offset or NullableOffset. Its bindings
    ''' use DataSourceUpdateMode.Never, so when the user enters a valid date it raises ValidDateEntered,
    ''' then writes the date back to its binding itself.
    ''' </summary>
    Public Class WICDateTimePicker : Inherits DateTimePicker

        Public Enum BindTypes
            DateTime
            DateTimeOffset
        End Enum

        Public Enum DateTypes
            ShortDate
        End Enum

        Public Event ValidDateEntered As EventHandler

        Private _settingValue As Boolean
        Private _isNull As Boolean
        Private _readOnly As Boolean
        Private _customFormat As String = "MM/dd/yyyy"

        Public Property BindType As BindTypes
        Public Property DateType As DateTypes
        Public Property DateAsSaved As DateTimeOffset
        Public Property NullableDateAsSaved As DateTimeOffset?
        Public Property DateOnly As Date
        Public Property IncompleteDate As Boolean
        Public Property SuppressValidation As Boolean
        Public Property UseTime As Boolean
        Public Property UseUTC As Boolean
        Public Property UsingShortDate As Boolean
        Public Property CanBeNull As Boolean

        ''' <summary>
        ''' Mono's drop-down calendar leaves the value unchanged when the date it already holds is picked,
        ''' so a blank picker takes that date when its calendar reports the pick.
        ''' </summary>
        Public Sub New()
            Format = DateTimePickerFormat.Custom
            MyBase.CustomFormat = _customFormat
            Dim calendar As MonthCalendar = TryCast(GetType(DateTimePicker).GetField("month_calendar", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(Me), MonthCalendar)
            If calendar IsNot Nothing Then AddHandler calendar.DateSelected, Sub() If _isNull Then OnValueChanged(EventArgs.Empty)
        End Sub

        Public Shadows Property CustomFormat As String
            Get
                Return _customFormat
            End Get
            Set(ByVal value As String)
                _customFormat = value
                ShowFormat()
            End Set
        End Property

        ''' <summary>An empty color keeps the calendar's own, as on .NET; Mono would draw with it.</summary>
        Public Shadows Property CalendarForeColor As Color
            Get
                Return MyBase.CalendarForeColor
            End Get
            Set(ByVal value As Color)
                If Not value.IsEmpty Then MyBase.CalendarForeColor = value
            End Set
        End Property

        Public Shadows Property CalendarMonthBackground As Color
            Get
                Return MyBase.CalendarMonthBackground
            End Get
            Set(ByVal value As Color)
                If Not value.IsEmpty Then MyBase.CalendarMonthBackground = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                _readOnly = value
                Enabled = Not value
            End Set
        End Property

        ''' <summary>A date outside the picker's range, such as Date.MinValue, leaves it blank.</summary>
        Public Shadows Property Value As Date
            Get
                Return MyBase.Value
            End Get
            Set(ByVal value As Date)
                SetDate(value)
            End Set
        End Property

        Public Property NullableValue As Date?
            Get
                If _isNull Then Return Nothing
                Return MyBase.Value
            End Get
            Set(ByVal value As Date?)
                SetDate(value.GetValueOrDefault())
            End Set
        End Property

        Public Property Offset As DateTimeOffset
            Get
                Return New DateTimeOffset(MyBase.Value)
            End Get
            Set(ByVal value As DateTimeOffset)
                SetDate(value.DateTime)
            End Set
        End Property

        Public Property NullableOffset As DateTimeOffset?
            Get
                If _isNull Then Return Nothing
                Return New DateTimeOffset(MyBase.Value)
            End Get
            Set(ByVal value As DateTimeOffset?)
                SetDate(If(value.HasValue, value.Value.DateTime, Date.MinValue))
            End Set
        End Property

        Private Sub SetDate(ByVal value As Date)
            _settingValue = True
            Try
                _isNull = value < MinDate OrElse value > MaxDate
                ShowFormat()
                If Not _isNull Then MyBase.Value = value
            Finally
                _settingValue = False
            End Try
        End Sub

        ''' <summary>Shows the picker blank or with its format; Mono does not repaint for a change of format alone.</summary>
        Private Sub ShowFormat()
            MyBase.CustomFormat = If(_isNull, " ", _customFormat)
            Invalidate()
        End Sub

        Protected Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)
            MyBase.OnValueChanged(eventargs)
            If _settingValue OrElse _readOnly Then Return
            _isNull = False
            ShowFormat()
            RaiseEvent ValidDateEntered(Me, EventArgs.Empty)
            WriteBack()
        End Sub

        ''' <summary>Delete or Backspace blanks a picker that can be blank.</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If CanBeNull AndAlso Not _readOnly AndAlso (e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back) Then
                SetDate(Date.MinValue)
                WriteBack()
            End If
        End Sub

        Private Sub WriteBack()
            For Each b As Binding In DataBindings
                Dim current As Object = b.BindingManagerBase.Current
                b.BindingManagerBase.GetItemProperties()(b.BindingMemberInfo.BindingField).SetValue(current, GetType(WICDateTimePicker).GetProperty(b.PropertyName).GetValue(Me, Nothing))
            Next
        End Sub
    End Class
End Namespace
