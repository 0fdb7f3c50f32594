Imports DevExpress.Xpo
Imports DevExpress.Data.Filtering

Namespace GarnoTor.timeslots
#Region "ts_booking_working_times"
''' <summary>
''' Holds one row of ts_booking_working_times per calendar. Each day repeats the same five columns:
''' price, limit, length, lunch start and lunch end. A change to one day's shape must therefore be
''' repeated in all seven blocks and in the table.
''' </summary>
<Persistent("ts_booking_working_times")> _
Public Class working_times
	Inherits XPLiteObject
	Private fcalendar_id As UInteger
	''' <summary>
	''' The calendar id is itself the primary key, so there is at most one working-time row per
	''' calendar. Plain Key does not auto-generate, so callers must assign the id before saving.
	''' UInteger covers 0 through 4294967295.
	''' </summary>
	<Key> _
	Public Property calendar_id() As UInteger
		Get
			Return fcalendar_id
		End Get
		Set(ByVal value As UInteger)
			' The same SetPropertyValue path as every other column, so a key change is tracked
			' like any ordinary field change.
			SetPropertyValue(Of UInteger)(NameOf(calendar_id), fcalendar_id, value)
		End Set
	End Property
	''' <summary>
	''' Monday starts the weekly block, and the remaining days follow in the same order through
	''' Sunday.
	''' </summary>
	Private fmonday_price As Decimal
	''' <summary>
	''' Decimal keeps base-10 values exactly, so a price of 12.50 is stored as 12.50 with no binary
	''' rounding. The setter accepts zero and negative prices unchecked.
	''' </summary>
	Public Property monday_price() As Decimal
		Get
			Return fmonday_price
		End Get
		Set(ByVal value As Decimal)
			' SetPropertyValue marks the object modified and raises change notification only when
			' the value actually differs.
			SetPropertyValue(Of Decimal)(NameOf(monday_price), fmonday_price, value)
		End Set
	End Property
	''' <summary>
	''' UShort column, 0 to 65535. Converting a negative or larger value to UShort throws
	''' OverflowException before XPO sees it.
	''' </summary>
	Private fmonday_limit As UShort
	''' <summary>
	''' Nothing in this class ties the limit to the length or the price. A limit of 0 is stored like
	''' any other value.
	''' </summary>
	Public Property monday_limit() As UShort
		Get
			Return fmonday_limit
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(monday_limit), fmonday_limit, value)
		End Set
	End Property
	''' <summary>
	''' Same UShort range as the limit. Its unit is not set here.
	''' </summary>
	Private fmonday_length As UShort
	''' <summary>
	''' Like the limit, this value is not compared with the lunch-break times or minimal_time
	''' anywhere in this class.
	''' </summary>
	Public Property monday_length() As UShort
		Get
			Return fmonday_length
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(monday_length), fmonday_length, value)
		End Set
	End Property
	''' <summary>
	''' Times are kept as text of up to 10 characters. Nothing here parses or checks the format, so
	''' readers must handle empty, Nothing or malformed values.
	''' </summary>
	Private fmonday_lunch_break_start As String
	''' <summary>
	''' Size(10) only sets the column width used for mapping. The setter neither truncates nor
	''' rejects a longer string, so an 11-character value reaches the save step unchanged.
	''' </summary>
	<Size(10)> _
	Public Property monday_lunch_break_start() As String
		Get
			Return fmonday_lunch_break_start
		End Get
		Set(ByVal value As String)
			' Nothing is also accepted here, so an unset lunch start and an empty string are
			' different stored states.
			SetPropertyValue(Of String)(NameOf(monday_lunch_break_start), fmonday_lunch_break_start, value)
		End Set
	End Property
	''' <summary>
	''' No check that the end follows the start; both are free text.
	''' </summary>
	Private fmonday_lunch_break_end As String
	<Size(10)> _
	Public Property monday_lunch_break_end() As String
		Get
			Return fmonday_lunch_break_end
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(monday_lunch_break_end), fmonday_lunch_break_end, value)
		End Set
	End Property
	''' <summary>
	''' Tuesday repeats Monday's column types exactly: Decimal price, UShort limit and length, and
	''' two Size(10) text times.
	''' </summary>
	Private ftuesday_price As Decimal
	Public Property tuesday_price() As Decimal
		Get
			Return ftuesday_price
		End Get
		Set(ByVal value As Decimal)
			' NameOf yields "tuesday_price", the name XPO reports in change notifications. Each
			' copied setter must name its own property so that listeners see the column that
			' actually changed.
			SetPropertyValue(Of Decimal)(NameOf(tuesday_price), ftuesday_price, value)
		End Set
	End Property
	Private ftuesday_limit As UShort
	Public Property tuesday_limit() As UShort
		Get
			Return ftuesday_limit
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(tuesday_limit), ftuesday_limit, value)
		End Set
	End Property
	Private ftuesday_length As UShort
	Public Property tuesday_length() As UShort
		Get
			Return ftuesday_length
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(tuesday_length), ftuesday_length, value)
		End Set
	End Property
	Private ftuesday_lunch_break_start As String
	''' <summary>
	''' A new object starts with Nothing in every lunch-break field, because AfterConstruction
	''' assigns no defaults.
	''' </summary>
	<Size(10)> _
	Public Property tuesday_lunch_break_start() As String
		Get
			Return ftuesday_lunch_break_start
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(tuesday_lunch_break_start), ftuesday_lunch_break_start, value)
		End Set
	End Property
	Private ftuesday_lunch_break_end As String
	<Size(10)> _
	Public Property tuesday_lunch_break_end() As String
		Get
			Return ftuesday_lunch_break_end
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(tuesday_lunch_break_end), ftuesday_lunch_break_end, value)
		End Set
	End Property
	''' <summary>
	''' Wednesday block, with the same types, sizes and absence of checks as the blocks above.
	''' </summary>
	Private fwednesday_price As Decimal
	Public Property wednesday_price() As Decimal
		Get
			Return fwednesday_price
		End Get
		Set(ByVal value As Decimal)
			SetPropertyValue(Of Decimal)(NameOf(wednesday_price), fwednesday_price, value)
		End Set
	End Property
	Private fwednesday_limit As UShort
	''' <summary>
	''' A newly created object reads 0 here until a value is assigned, which is the UShort default.
	''' </summary>
	Public Property wednesday_limit() As UShort
		Get
			Return fwednesday_limit
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(wednesday_limit), fwednesday_limit, value)
		End Set
	End Property
	Private fwednesday_length As UShort
	Public Property wednesday_length() As UShort
		Get
			Return fwednesday_length
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(wednesday_length), fwednesday_length, value)
		End Set
	End Property
	Private fwednesday_lunch_break_start As String
	<Size(10)> _
	Public Property wednesday_lunch_break_start() As String
		Get
			Return fwednesday_lunch_break_start
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(wednesday_lunch_break_start), fwednesday_lunch_break_start, value)
		End Set
	End Property
	Private fwednesday_lunch_break_end As String
	''' <summary>
	''' Start and end are independent strings, so a reader comparing them as text would sort "9:00"
	''' after "12:00".
	''' </summary>
	<Size(10)> _
	Public Property wednesday_lunch_break_end() As String
		Get
			Return fwednesday_lunch_break_end
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(wednesday_lunch_break_end), fwednesday_lunch_break_end, value)
		End Set
	End Property
	''' <summary>
	''' Thursday block, laid out like the others, with no derived or shared values between days.
	''' </summary>
	Private fthursday_price As Decimal
	Public Property thursday_price() As Decimal
		Get
			Return fthursday_price
		End Get
		Set(ByVal value As Decimal)
			SetPropertyValue(Of Decimal)(NameOf(thursday_price), fthursday_price, value)
		End Set
	End Property
	Private fthursday_limit As UShort
	Public Property thursday_limit() As UShort
		Get
			Return fthursday_limit
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(thursday_limit), fthursday_limit, value)
		End Set
	End Property
	''' <summary>
	''' UShort length, so 65535 is the largest value this column can hold.
	''' </summary>
	Private fthursday_length As UShort
	Public Property thursday_length() As UShort
		Get
			Return fthursday_length
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(thursday_length), fthursday_length, value)
		End Set
	End Property
	Private fthursday_lunch_break_start As String
	<Size(10)> _
	Public Property thursday_lunch_break_start() As String
		Get
			Return fthursday_lunch_break_start
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(thursday_lunch_break_start), fthursday_lunch_break_start, value)
		End Set
	End Property
	Private fthursday_lunch_break_end As String
	<Size(10)> _
	Public Property thursday_lunch_break_end() As String
		Get
			Return fthursday_lunch_break_end
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(thursday_lunch_break_end), fthursday_lunch_break_end, value)
		End Set
	End Property
	''' <summary>
	''' Friday block. Its values are stored independently of Thursday's; nothing here copies one day
	''' into another.
	''' </summary>
	Private ffriday_price As Decimal
	Public Property friday_price() As Decimal
		Get
			Return ffriday_price
		End Get
		Set(ByVal value As Decimal)
			SetPropertyValue(Of Decimal)(NameOf(friday_price), ffriday_price, value)
		End Set
	End Property
	Private ffriday_limit As UShort
	Public Property friday_limit() As UShort
		Get
			Return ffriday_limit
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(friday_limit), ffriday_limit, value)
		End Set
	End Property
	Private ffriday_length As UShort
	Public Property friday_length() As UShort
		Get
			Return ffriday_length
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(friday_length), ffriday_length, value)
		End Set
	End Property
	''' <summary>
	''' Same unparsed Size(10) text as Monday's lunch start, with the same empty and Nothing cases
	''' for readers to handle.
	''' </summary>
	Private ffriday_lunch_break_start As String
	<Size(10)> _
	Public Property friday_lunch_break_start() As String
		Get
			Return ffriday_lunch_break_start
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(friday_lunch_break_start), ffriday_lunch_break_start, value)
		End Set
	End Property
	Private ffriday_lunch_break_end As String
	<Size(10)> _
	Public Property friday_lunch_break_end() As String
		Get
			Return ffriday_lunch_break_end
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(friday_lunch_break_end), ffriday_lunch_break_end, value)
		End Set
	End Property
	''' <summary>
	''' Saturday block. This class has no separate flag for a closed day, so only the stored price,
	''' limit, length and break values describe it.
	''' </summary>
	Private fsaturday_price As Decimal
	Public Property saturday_price() As Decimal
		Get
			Return fsaturday_price
		End Get
		Set(ByVal value As Decimal)
			SetPropertyValue(Of Decimal)(NameOf(saturday_price), fsaturday_price, value)
		End Set
	End Property
	Private fsaturday_limit As UShort
	''' <summary>
	''' Weekend limits share the 0 to 65535 UShort range with the weekdays.
	''' </summary>
	Public Property saturday_limit() As UShort
		Get
			Return fsaturday_limit
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(saturday_limit), fsaturday_limit, value)
		End Set
	End Property
	Private fsaturday_length As UShort
	Public Property saturday_length() As UShort
		Get
			Return fsaturday_length
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(saturday_length), fsaturday_length, value)
		End Set
	End Property
	Private fsaturday_lunch_break_start As String
	<Size(10)> _
	Public Property saturday_lunch_break_start() As String
		Get
			Return fsaturday_lunch_break_start
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(saturday_lunch_break_start), fsaturday_lunch_break_start, value)
		End Set
	End Property
	Private fsaturday_lunch_break_end As String
	<Size(10)> _
	Public Property saturday_lunch_break_end() As String
		Get
			Return fsaturday_lunch_break_end
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(saturday_lunch_break_end), fsaturday_lunch_break_end, value)
		End Set
	End Property
	''' <summary>
	''' Sunday is the last of the seven daily blocks, after which only the single minimal_time
	''' column remains.
	''' </summary>
	Private fsunday_price As Decimal
	Public Property sunday_price() As Decimal
		Get
			Return fsunday_price
		End Get
		Set(ByVal value As Decimal)
			SetPropertyValue(Of Decimal)(NameOf(sunday_price), fsunday_price, value)
		End Set
	End Property
	Private fsunday_limit As UShort
	Public Property sunday_limit() As UShort
		Get
			Return fsunday_limit
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(sunday_limit), fsunday_limit, value)
		End Set
	End Property
	Private fsunday_length As UShort
	Public Property sunday_length() As UShort
		Get
			Return fsunday_length
		End Get
		Set(ByVal value As UShort)
			SetPropertyValue(Of UShort)(NameOf(sunday_length), fsunday_length, value)
		End Set
	End Property
	Private fsunday_lunch_break_start As String
	<Size(10)> _
	Public Property sunday_lunch_break_start() As String
		Get
			Return fsunday_lunch_break_start
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(sunday_lunch_break_start), fsunday_lunch_break_start, value)
		End Set
	End Property
	Private fsunday_lunch_break_end As String
	<Size(10)> _
	Public Property sunday_lunch_break_end() As String
		Get
			Return fsunday_lunch_break_end
		End Get
		Set(ByVal value As String)
			' Last per-day setter. Any new per-day column must be added to all seven blocks to
			' keep the layout uniform.
			SetPropertyValue(Of String)(NameOf(sunday_lunch_break_end), fsunday_lunch_break_end, value)
		End Set
	End Property
	''' <summary>
	''' Shared by all days rather than set per weekday. Stored as text of at most 10 characters and
	''' not parsed here, like the lunch-break fields.
	''' </summary>
	Private fminimal_time As String
	''' <summary>
	''' Unlike the lengths, which are UShort numbers, this value is text, so comparing it with a
	''' day's length requires parsing by the reader.
	''' </summary>
	<Size(10)> _
	Public Property minimal_time() As String
		Get
			Return fminimal_time
		End Get
		Set(ByVal value As String)
			SetPropertyValue(Of String)(NameOf(minimal_time), fminimal_time, value)
		End Set
	End Property
    ''' <summary>
    ''' Every instance belongs to the given Session, and its changes are saved only through it.
    ''' </summary>
    Public Sub New(ByVal session As Session)
        ' This is the only constructor, so every instance must be created with a Session. Passing
        ' it to the base constructor is what attaches the object.
        MyBase.New(session)
    End Sub
    ''' <summary>
    ''' Runs only for newly created objects, not for rows loaded from the database, so defaults for
    ''' new calendars belong here.
    ''' </summary>
    Public Overrides Sub AfterConstruction()
        ' No defaults follow the base call, so new rows start with 0 in the numeric columns and
        ' Nothing in the text columns.
        MyBase.AfterConstruction()
    End Sub
End Class
#End Region
End Namespace
