''' <summary>
''' NOTE - DEVELOPED FOR .NET - IF YOU HAVE ISSUES WITH THIS CLASS - CONTACT THE .NET TEAM
''' </summary>
''' <remarks>
''' </remarks>
<ComClass(DateTimeFunctions.ClassId, DateTimeFunctions.InterfaceId, DateTimeFunctions.EventsId)> Public Class DateTimeFunctions
    Implements IDisposable

#Region " COM GUIDs "
    ''' <summary>
    ''' The three constants feed the ComClass attribute on the class and fix the COM identities of
    ''' the class, its interface and its events interface. Registered COM clients bind to these
    ''' values, so changing any of them breaks those clients until they are re-registered.
    ''' </summary>
    Public Const ClassId As String = "27c0c0cd-3add-4938-b3ac-bba2492e7b7f"
    Public Const InterfaceId As String = "7dba4f5a-27b5-49b7-baa7-9128cb30690f"
    Public Const EventsId As String = "eb3f0854-2d25-4f5f-a0fb-6f966519e592"
#End Region

#Region " Class Memory "
    ''' <summary>
    ''' Stands for "no date or time". TimeToString, DateToLongPf and TimeToLongPf compare incoming
    ''' Date values against it, and LongToDateTimePf returns it for a zero date. Visual Basic
    ''' converts the string to a Date under the current culture before comparing. Day and month are
    ''' both 1, so either day/month order gives the same value.
    ''' </summary>
    Private Const Min_Date_Time As String = "1/1/100 00:00:00"

#End Region
#Region " Class Constants and Enums "
#End Region
#Region " Class Structures "
#End Region
#Region " API Declarations "

    ''' <summary>
    ''' Win32 call that returns the user's default locale identifier. LongToDateTimePf calls it
    ''' before it builds a date.
    ''' </summary>
    Private Declare Function GetUserDefaultLCID Lib "kernel32" () As Long

#End Region
#Region " Clas Defines "
#End Region
#Region " Class Variables "
#End Region
#Region " Class Properties "
#End Region
#Region " Class Constructors "

    ''' <summary>
    ''' COM creation through ComClass needs a public parameterless constructor. The class keeps no
    ''' per-instance state, so the constructor has nothing to set up.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region " Class Methods "

    ''' <summary>
    ''' Both outputs are offset from today's date at midnight. For example, iDaysBack 7 and
    ''' iDaysFuture 3 give a start seven days ago and an end three days ahead. A negative iDaysBack
    ''' moves the start forward instead. If AddDays throws, the exception is swallowed and the ByRef
    ''' arguments keep whatever the caller passed in.
    ''' </summary>
    Public Sub GetDateRange(ByVal iDaysBack As Short, ByVal iDaysFuture As Short, ByRef dtRtnStartingDate As Date, ByRef dtRtnEndingDate As Date)

        Try
            Dim dtToday As Date
            dtToday = Date.Today

            dtRtnStartingDate = dtToday.AddDays(iDaysBack * -1)
            dtRtnEndingDate = dtToday.AddDays(iDaysFuture)

        Catch exErr As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True for Monday through Friday and False for Saturday and Sunday. GetDate relies on
    ''' this when it counts business days in the TodayPlusWeekday case.
    ''' </summary>
    Private Function IsThisDateAWeekday(ByVal dtSomedate As Date) As Boolean
        Dim bRtnValue As Boolean = False

        If dtSomedate.DayOfWeek = DayOfWeek.Monday Then bRtnValue = True
        If dtSomedate.DayOfWeek = DayOfWeek.Tuesday Then bRtnValue = True
        If dtSomedate.DayOfWeek = DayOfWeek.Wednesday Then bRtnValue = True
        If dtSomedate.DayOfWeek = DayOfWeek.Thursday Then bRtnValue = True
        If dtSomedate.DayOfWeek = DayOfWeek.Friday Then bRtnValue = True

        Return bRtnValue

    End Function

    ''' <summary>
    ''' The result is computed from the dtToday argument, not from the system clock. iDaysToAdd is
    ''' read only by the Today and TodayPlusWeekday cases. An enum value with no matching case, or
    ''' an exception inside a case, returns dtRtnValue as it stands, which is the default Date if
    ''' nothing was assigned yet. Every case except Today builds its result with DateSerial, so the
    ''' time of day is dropped.
    ''' </summary>
    Public Function GetDate(ByVal dtToday As Date, ByVal eDateGetType As TrxEnums.DateGetType, ByVal iDaysToAdd As Short) As Date

        Dim dtRtnValue As Date

        Try

            Select Case eDateGetType

                Case TrxEnums.DateGetType.FirstOfMonth

                    dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, 1)

                Case TrxEnums.DateGetType.FirstOfNextYear

                    dtRtnValue = DateSerial(dtToday.Year + 1, 1, 1)

                Case TrxEnums.DateGetType.FirstOfYear

                    dtRtnValue = DateSerial(dtToday.Year, 1, 1)

                Case TrxEnums.DateGetType.FirstWeekdayThisMonth
                    Dim bIsWeekday As Boolean = False
                    Dim iDayOfMonth As Short = 0
                    Dim dtSomeDate As Date

                    ' Walks forward from day 1 until it reaches a weekday, so the loop runs at
                    ' most three times. If the 1st is a Saturday, days 1 and 2 are skipped and the
                    ' 3rd, a Monday, is returned.
                    Do While bIsWeekday = False

                        iDayOfMonth += 1
                        dtSomeDate = DateSerial(dtToday.Year, dtToday.Month, iDayOfMonth)

                        Select Case dtSomeDate.DayOfWeek
                            Case DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday
                                bIsWeekday = True
                        End Select
                    Loop

                    dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, iDayOfMonth)

                Case TrxEnums.DateGetType.FirstWeekdayThisWeek

                    ' Weeks run Monday to Friday here. A Sunday maps forward to the following
                    ' Monday, and a Saturday (Case Else) maps back five days to the Monday before
                    ' it.
                    Select Case dtToday.DayOfWeek

                        Case DayOfWeek.Sunday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(1)

                        Case DayOfWeek.Monday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day)

                        Case DayOfWeek.Tuesday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(-1)

                        Case DayOfWeek.Wednesday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(-2)

                        Case DayOfWeek.Thursday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(-3)

                        Case DayOfWeek.Friday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(-4)

                        Case Else

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(-5)


                    End Select

                Case TrxEnums.DateGetType.LastDayOfMonth

                    Dim dtTempDate As Date
                    ' The last day of the month is found by going to the first of the next month
                    ' and stepping back one day. This handles 28-, 29-, 30- and 31-day months, and
                    ' December rolls into January of the next year.
                    dtTempDate = DateSerial(dtToday.Year, dtToday.Month, 1).AddMonths(1)
                    dtTempDate = dtTempDate.AddDays(-1)

                    dtRtnValue = dtTempDate

                Case TrxEnums.DateGetType.LastOfYear

                    dtRtnValue = DateSerial(dtToday.Year, 12, 31)

                Case TrxEnums.DateGetType.LastWeekdayThisMonth
                    Dim bIsWeekday As Boolean = False
                    Dim iDayOfMonth As Short = 0
                    Dim dtSomeDate As Date
                    Dim dtTempDate As Date

                    dtTempDate = DateSerial(dtToday.Year, dtToday.Month, 1).AddMonths(1)
                    dtTempDate = dtTempDate.AddDays(-1)

                    iDayOfMonth = dtTempDate.Day

                    ' Steps back from the month's last day until it reaches a weekday. For
                    ' example, if a month ends on Sunday the 30th, day 29 is a Saturday and the
                    ' loop stops at Friday the 28th.
                    Do While bIsWeekday = False

                        dtSomeDate = DateSerial(dtToday.Year, dtToday.Month, iDayOfMonth)


                        Select Case dtSomeDate.DayOfWeek

                            Case DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday

                                bIsWeekday = True

                        End Select

                        If bIsWeekday Then
                            Exit Do
                        Else
                            iDayOfMonth -= 1
                        End If
                    Loop

                    dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, iDayOfMonth)

                Case TrxEnums.DateGetType.LastWeekdayThisWeek

                    ' Returns the Friday of the current Monday-to-Friday week. A Sunday looks five
                    ' days ahead to the following Friday, and a Saturday (Case Else) looks one day
                    ' back.
                    Select Case dtToday.DayOfWeek

                        Case DayOfWeek.Sunday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(5)

                        Case DayOfWeek.Monday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(4)

                        Case DayOfWeek.Tuesday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(3)

                        Case DayOfWeek.Wednesday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(2)

                        Case DayOfWeek.Thursday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(1)

                        Case DayOfWeek.Friday

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day)

                        Case Else

                            dtRtnValue = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(-1)

                    End Select

                Case TrxEnums.DateGetType.Today

                    ' This case keeps any time of day that dtToday carries, because it adds days
                    ' to the argument itself rather than rebuilding it with DateSerial.
                    dtRtnValue = dtToday.AddDays(iDaysToAdd)

                Case TrxEnums.DateGetType.TodayPlusWeekday
                    Dim dtSomeDate As Date
                    Dim iDay As Short = 0
                    Dim iDayOfTheWeek As Short = 0
                    Dim iDayCount As Short = 0

                    dtSomeDate = dtToday

                    iDayOfTheWeek = dtSomeDate.DayOfWeek

                    ' Steps one calendar day at a time in the direction of iDaysToAdd's sign and
                    ' counts only the days IsThisDateAWeekday accepts. For example, a Friday with
                    ' iDaysToAdd 1 passes Saturday and Sunday uncounted and returns Monday. With
                    ' iDaysToAdd 0 the loop never runs, so dtToday is returned unchanged, time
                    ' included.
                    Do While iDayCount <> Math.Abs(iDaysToAdd)

                        If iDaysToAdd < 0 Then
                            iDay -= 1
                        Else
                            iDay += 1
                        End If

                        dtSomeDate = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day).AddDays(iDay)
                        If IsThisDateAWeekday(dtSomeDate) Then

                            iDayCount += 1

                        End If

                    Loop

                    dtRtnValue = dtSomeDate

            End Select

        Catch exErr As Exception

        End Try

        Return dtRtnValue

    End Function

    ''' <summary>
    ''' Weeks here run Sunday to Saturday, because DayOfWeek numbers Sunday as 0 and Saturday as 6.
    ''' Subtracting the day number from a date therefore lands on that week's Sunday. An unmatched
    ''' enum value or a swallowed exception leaves both ByRef arguments as the caller passed them.
    ''' </summary>
    Public Sub GetDateRange(ByVal eRangeType As TrxEnums.DatePeriodType, ByRef dtRtnStartingDate As Date, ByRef dtRtnEndingDate As Date)

        Try
            Dim iDayofTheWeek As Short = 0
            Dim dtToday As Date

            dtToday = Date.Today

            iDayofTheWeek = dtToday.DayOfWeek


            Select Case eRangeType

                Case TrxEnums.DatePeriodType.AllDates

                    ' Fixed outer bounds used when no date filtering is wanted.
                    dtRtnStartingDate = #1/1/1753#
                    dtRtnEndingDate = #12/31/2100#

                Case TrxEnums.DatePeriodType.LastWeek

                    ' First finds this week's Sunday. One day before it is last Saturday, which
                    ' becomes the end. Stepping back by that Saturday's day number (6) gives last
                    ' Sunday. For example, on a Wednesday (3) the start is the Sunday ten days
                    ' back and the end is the Saturday four days back.
                    If iDayofTheWeek > 0 Then
                        dtRtnStartingDate = dtToday.AddDays(iDayofTheWeek * -1)
                    Else
                        dtRtnStartingDate = dtToday
                    End If

                    dtRtnEndingDate = dtRtnStartingDate.AddDays(-1)

                    dtRtnStartingDate = dtRtnEndingDate.AddDays(dtRtnEndingDate.DayOfWeek * -1)

                Case TrxEnums.DatePeriodType.NextMonth

                    ' Adding a month before snapping to day 1 avoids day overflow: AddMonths
                    ' clamps, so January 31 becomes the end of February, and DateSerial then moves
                    ' it to February 1.
                    dtRtnStartingDate = dtToday.AddMonths(1)
                    dtRtnStartingDate = DateSerial(dtRtnStartingDate.Year, dtRtnStartingDate.Month, 1)

                    dtRtnEndingDate = dtRtnStartingDate.AddMonths(1)
                    dtRtnEndingDate = dtRtnEndingDate.AddDays(-1)


                Case TrxEnums.DatePeriodType.NextWeek

                    ' Moves into next week before snapping back to its Sunday, so the range is the
                    ' full Sunday-to-Saturday week after the current one.
                    dtRtnStartingDate = dtToday.AddDays(7)
                    iDayofTheWeek = dtRtnStartingDate.DayOfWeek

                    If iDayofTheWeek > 0 Then
                        dtRtnStartingDate = dtRtnStartingDate.AddDays(iDayofTheWeek * -1)
                    Else
                        dtRtnStartingDate = dtRtnStartingDate
                    End If

                    dtRtnEndingDate = dtRtnStartingDate.AddDays(6)

                Case TrxEnums.DatePeriodType.ThisMonth

                    dtRtnStartingDate = DateSerial(dtToday.Year, dtToday.Month, 1)

                    dtRtnEndingDate = dtRtnStartingDate.AddMonths(1)
                    dtRtnEndingDate = dtRtnEndingDate.AddDays(-1)

                Case TrxEnums.DatePeriodType.ThisWeek

                    If iDayofTheWeek > 0 Then
                        dtRtnStartingDate = dtToday.AddDays(iDayofTheWeek * -1)
                    Else
                        dtRtnStartingDate = dtToday
                    End If

                    dtRtnEndingDate = dtRtnStartingDate.AddDays(6)

                Case TrxEnums.DatePeriodType.Today

                    dtRtnStartingDate = dtToday
                    dtRtnEndingDate = dtToday

                Case TrxEnums.DatePeriodType.Yesterday

                    dtRtnStartingDate = dtToday.AddDays(-1)
                    dtRtnEndingDate = dtToday.AddDays(-1)

                Case TrxEnums.DatePeriodType.ThisWeekNextWeek
                    ' Spans this week and next, from this week's Sunday to the Saturday thirteen
                    ' days later, fourteen days in all.
                    If iDayofTheWeek > 0 Then
                        dtRtnStartingDate = dtToday.AddDays(iDayofTheWeek * -1)
                    Else
                        dtRtnStartingDate = dtToday
                    End If

                    dtRtnEndingDate = dtRtnStartingDate.AddDays(13)

                Case TrxEnums.DatePeriodType.ThisMonthNextMonth

                    dtRtnStartingDate = DateSerial(dtToday.Year, dtToday.Month, 1)

                    dtRtnEndingDate = dtRtnStartingDate.AddMonths(2)
                    dtRtnEndingDate = dtRtnEndingDate.AddDays(-1)

                Case TrxEnums.DatePeriodType.LastMonthThisMonthNextMonth

                    ' Covers three whole calendar months: the first of last month through the last
                    ' day of next month. The end is found as the first of this month plus two
                    ' months, minus one day.
                    dtRtnStartingDate = DateSerial(dtToday.Year, dtToday.Month, 1)
                    dtRtnStartingDate = dtRtnStartingDate.AddMonths(-1)

                    dtRtnEndingDate = DateSerial(dtToday.Year, dtToday.Month, 1)
                    dtRtnEndingDate = dtRtnEndingDate.AddMonths(2)
                    dtRtnEndingDate = dtRtnEndingDate.AddDays(-1)

                Case TrxEnums.DatePeriodType.LastWeekThisWeekNextWeek

                    ' The start is built the same way as in LastWeek and the end the same way as
                    ' in NextWeek. The result is 21 days, from last week's Sunday to next week's
                    ' Saturday.
                    If iDayofTheWeek > 0 Then
                        dtRtnStartingDate = dtToday.AddDays(iDayofTheWeek * -1)
                    Else
                        dtRtnStartingDate = dtToday
                    End If

                    dtRtnEndingDate = dtRtnStartingDate.AddDays(-1)
                    dtRtnStartingDate = dtRtnEndingDate.AddDays(dtRtnEndingDate.DayOfWeek * -1)

                    Dim dtTempDate As Date
                    dtTempDate = dtToday.AddDays(7)
                    iDayofTheWeek = dtTempDate.DayOfWeek

                    If iDayofTheWeek > 0 Then
                        dtTempDate = dtTempDate.AddDays(iDayofTheWeek * -1)
                    Else
                        dtTempDate = dtTempDate
                    End If

                    dtRtnEndingDate = dtTempDate.AddDays(6)

                Case TrxEnums.DatePeriodType.FirstCalQtr

                    ' All four quarter cases use today's year, so they always describe the current
                    ' calendar year, whichever quarter today falls in.
                    dtRtnStartingDate = DateSerial(dtToday.Year, 1, 1)
                    dtRtnEndingDate = dtRtnStartingDate.AddMonths(3)
                    dtRtnEndingDate = dtRtnEndingDate.AddDays(-1)

                Case TrxEnums.DatePeriodType.SecondCalQtr

                    dtRtnStartingDate = DateSerial(dtToday.Year, 4, 1)
                    dtRtnEndingDate = dtRtnStartingDate.AddMonths(3)
                    dtRtnEndingDate = dtRtnEndingDate.AddDays(-1)

                Case TrxEnums.DatePeriodType.ThirdCalQtr

                    dtRtnStartingDate = DateSerial(dtToday.Year, 7, 1)
                    dtRtnEndingDate = dtRtnStartingDate.AddMonths(3)
                    dtRtnEndingDate = dtRtnEndingDate.AddDays(-1)

                Case TrxEnums.DatePeriodType.FourthCalQtr

                    dtRtnStartingDate = DateSerial(dtToday.Year, 10, 1)
                    dtRtnEndingDate = dtRtnStartingDate.AddMonths(3)
                    dtRtnEndingDate = dtRtnEndingDate.AddDays(-1)

                Case TrxEnums.DatePeriodType.GreaterEqualToday

                    ' The open-ended "Greater" and "Less" cases stand in for an unbounded side
                    ' with a date 100 years away from today.
                    dtRtnStartingDate = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day)
                    dtRtnEndingDate = dtRtnStartingDate.AddYears(100)

                Case TrxEnums.DatePeriodType.GreaterToday

                    dtRtnStartingDate = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day)
                    dtRtnStartingDate = dtRtnStartingDate.AddDays(1)
                    dtRtnEndingDate = dtRtnStartingDate.AddYears(100)

                Case TrxEnums.DatePeriodType.LessEqualToday

                    dtRtnEndingDate = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day)
                    dtRtnStartingDate = dtRtnEndingDate.AddYears(-100)

                Case TrxEnums.DatePeriodType.LessToday

                    dtRtnEndingDate = DateSerial(dtToday.Year, dtToday.Month, dtToday.Day)
                    dtRtnEndingDate = dtRtnEndingDate.AddDays(-1)
                    dtRtnStartingDate = dtRtnEndingDate.AddYears(-100)

                Case TrxEnums.DatePeriodType.LastMonth

                    ' The day before the first of this month is the last day of last month. The
                    ' start is then the first of this month moved back one month, which also
                    ' crosses a year boundary correctly from January.
                    dtRtnStartingDate = DateSerial(dtToday.Year, dtToday.Month, 1)
                    dtRtnEndingDate = dtRtnStartingDate.AddDays(-1)

                    dtRtnStartingDate = dtRtnStartingDate.AddMonths(-1)

                Case TrxEnums.DatePeriodType.LastYear

                    dtRtnStartingDate = DateSerial(dtToday.Year - 1, 1, 1)
                    dtRtnEndingDate = DateSerial(dtToday.Year - 1, 12, 31)

            End Select

        Catch exErr As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The result is delivered only through p_iRtnTotalMinutes; the function's own return value is
    ''' never assigned, so it returns 0. Both times are read as HHMM digits, hours from positions
    ''' 0–1 and minutes from 2–3, and are added to the same base moment. For example, "0830" and
    ''' "1715" give 17×60+15 − (8×60+30) = 525 minutes. An end earlier than the start gives a
    ''' negative count.
    ''' </summary>
    Public Function GetElapseTime(ByVal sStartTime As String, ByVal sEndTime As String, ByRef p_iRtnTotalMinutes As Integer) As Integer
        ' Description:
        '       This method will get the elapsed time between the two times.
        Dim dtStartTime As Date = New DateTime(552877920000000000)
        Dim dtEndTime As Date = New DateTime(552877920000000000)

        sStartTime = sStartTime.Trim
        sEndTime = sEndTime.Trim

        Try

            ' A blank time adds nothing and stays at the base moment, so it counts as 00:00. A
            ' non-blank string shorter than four characters makes Substring throw. The Catch
            ' swallows that, leaving p_iRtnTotalMinutes as the caller passed it. Val turns
            ' non-numeric digits into 0.
            If sStartTime.Trim <> "" Then
                dtStartTime = DateAdd(DateInterval.Hour, Val(sStartTime.Substring(0, 2)), dtStartTime)
                dtStartTime = DateAdd(DateInterval.Minute, Val(sStartTime.Substring(2, 2)), dtStartTime)
            End If

            If sEndTime.Trim <> "" Then
                dtEndTime = DateAdd(DateInterval.Hour, Val(sEndTime.Substring(0, 2)), dtEndTime)
                dtEndTime = DateAdd(DateInterval.Minute, Val(sEndTime.Substring(2, 2)), dtEndTime)
            End If

            p_iRtnTotalMinutes = DateDiff(DateInterval.Minute, dtStartTime, dtEndTime)

        Catch exErr As Exception


        End Try

    End Function

    ''' <summary>
    ''' Produces HHMM or HHMMSS with each part padded to two digits, so 9:05:07 gives "0905" or
    ''' "090507". The no-date value gives "0". The midnight option applies only when seconds are
    ''' excluded: "0000" becomes "2400", while "000000" is left as it is.
    ''' </summary>
    Public Function TimeToString(ByVal TimeToConvert As Date, ByVal bIncludeSeconds As Boolean, ByVal bConvertMidnightTo2400 As Boolean) As String

        Dim sRtnValue As String


        If TimeToConvert = Min_Date_Time Then

            sRtnValue = "0"

        Else

            If bIncludeSeconds = True Then

                sRtnValue = Hour(TimeToConvert).ToString.PadLeft(2, "0") & _
                Minute(TimeToConvert).ToString.PadLeft(2, "0") & _
                Second(TimeToConvert).ToString.PadLeft(2, "0")

            Else

                sRtnValue = Hour(TimeToConvert).ToString.PadLeft(2, "0") & _
                Minute(TimeToConvert).ToString.PadLeft(2, "0")

                If sRtnValue.Trim = "0000" And bConvertMidnightTo2400 = True Then

                    sRtnValue = "2400"

                End If

            End If

        End If

        Return sRtnValue

    End Function

    ''' <summary>
    ''' Packs the date as the number yyyymmdd, with month and day padded to two digits. For example,
    ''' July 4 of 2023 becomes 20230704. The no-date value gives 0.
    ''' </summary>
    Public Function DateToLongPf(ByVal DateToConvert As Date) As Long
        ' Description:
        '       This function converts a date into a PowerHouse compatible long

        Dim lRtnValue As Long

        If DateToConvert = Min_Date_Time Then

            lRtnValue = 0

        Else
            lRtnValue = CType(Val(Year(DateToConvert).ToString & _
                               Month(DateToConvert).ToString.PadLeft(2, "0") & _
                               Microsoft.VisualBasic.Day(DateToConvert).ToString.PadLeft(2, "0")), Double)

        End If

        Return lRtnValue

    End Function

    ''' <summary>
    ''' Packs the time as hhmmss. Val then drops a leading zero, so 14:05:09 gives 140509 but
    ''' 09:05:00 gives 90500. The no-date value gives 0.
    ''' </summary>
    Public Function TimeToLongPf(ByVal TimeToConvert As Date) As Long
        ' Description:
        '       This function converts a time into a PowerHouse compatible long

        Dim lRtnValue As Long

        If TimeToConvert = Min_Date_Time Then

            lRtnValue = 0

        Else

            lRtnValue = CType(Val(Microsoft.VisualBasic.Hour(TimeToConvert).ToString.PadLeft(2, "0") & _
            Minute(TimeToConvert).ToString.PadLeft(2, "0") & _
            Second(TimeToConvert).ToString.PadLeft(2, "0")), Double)

        End If

        Return lRtnValue

    End Function

    Public Function LongToTimePf(ByVal LongTimeToConvert As Long) As Date
        ' Description:
        '       This function converts a PowerHouse compatible time variable into a date

        Dim dtRtnValue As String = ""
        ' sTimeFormat ends up holding "0", so the 0 branch below is the one taken and its output
        ' carries an AM/PM suffix.
        Dim sTimeFormat As String = 0

        sTimeFormat = Val(sTimeFormat)
        If LongTimeToConvert = 0 Then

        Else

            Dim sTempTime As String
            ' Padding to six digits restores the leading zero lost in hhmmss numbers, so 93005
            ' becomes "093005" before hours, minutes and seconds are cut out.
            sTempTime = LongTimeToConvert.ToString.Trim
            If sTempTime.Length < 6 Then
                sTempTime = sTempTime.PadLeft(6, "0")
            End If

            ' Worked through the branches: 113005 has leading digits 11, below 12, and becomes "
            ' 11:30:05 AM". 93005 has leading digits 93 as a number, so it falls to the last
            ' branch, which reads the padded "09" and gives " 9:30:05 AM".
            If sTimeFormat = 0 Then

                If Len(sTimeFormat) = 5 Then
                    dtRtnValue = dtRtnValue & _
                    " " & Left(sTempTime, 1) & ":" & Mid(sTempTime, 2, 2) & ":" & Right(sTempTime, 2) & _
                    " AM"
                ElseIf Val(Left(LongTimeToConvert, 2)) < 12 Then
                    dtRtnValue = dtRtnValue & _
                    " " & Left(sTempTime, 2) & ":" & Mid(sTempTime, 3, 2) & ":" & Right(sTempTime, 2) & _
                    " AM"
                Else
                    Dim sAMPM As String
                    sAMPM = "AM"
                    Dim iHours As Short
                    iHours = Val(Left(sTempTime, 2))
                    ' Hours of 12 and above are moved to the PM half, so 143005 becomes " 2:30:05 PM"
                    ' before CDate parses it.
                    If iHours >= 12 Then
                        iHours = iHours - 12
                        sAMPM = "PM"
                    End If
                    dtRtnValue = dtRtnValue & _
                    " " & iHours & ":" & Mid(sTempTime, 3, 2) & ":" & Right(sTempTime, 2) & _
                    " " & sAMPM
                End If


            ElseIf sTimeFormat = 1 Then

                If Len(sTimeFormat) = 5 Then
                    dtRtnValue = dtRtnValue & _
                    " " & Left(sTempTime, 1) & ":" & Mid(sTempTime, 2, 2) & ":" & Right(sTempTime, 2)

                Else
                    dtRtnValue = dtRtnValue & _
                    " " & Left(sTempTime, 2) & ":" & Mid(sTempTime, 3, 2) & ":" & Right(sTempTime, 2)

                End If

            End If
        End If

        ' If CDate cannot parse the built string, control jumps to the label and the function ends
        ' with the default Date. This includes a zero input, which leaves the string empty.
        On Error GoTo OopsError
        Return CDate(dtRtnValue)

OopsError:

    End Function

    ''' <summary>
    ''' For a non-zero input the date comes from DateSerial on the yyyymmdd digits: the first four
    ''' are the year, the fifth and sixth the month, the last two the day. For example, 20230704
    ''' gives July 4 of 2023 at midnight. A zero input instead returns Min_Date_Time parsed by
    ''' CDate, and a parse failure ends at the label with the default Date.
    ''' </summary>
    Public Function LongToDateTimePf(ByVal LongDateToConvert As Long, Optional ByVal LongTimeToConvert As Long = 0) As Date
        ' Description:
        '       This function converts a PowerHouse compatible date variable into a date

        Dim dtRtnValue As String

        If LongDateToConvert = 0 Then

            dtRtnValue = Min_Date_Time

        Else

            Dim sDateFormat As String = Space(2)
            Dim sTimeFormat As String = Space(2)
            Dim lUserLcid As Long
            Dim TMPVALUE As Long

            lUserLcid = GetUserDefaultLCID()

            TMPVALUE = 1

            sDateFormat = 0
            sTimeFormat = 0
            sDateFormat = Val(sDateFormat)
            sTimeFormat = Val(sTimeFormat)

            If TMPVALUE <> 0 Then

                If sDateFormat = 0 Then
                    dtRtnValue = Mid(LongDateToConvert, 5, 2) & "/" & Right(LongDateToConvert, 2) & "/" & Left(LongDateToConvert, 4)

                ElseIf sDateFormat = 1 Then
                    dtRtnValue = Right(LongDateToConvert, 2) & "/" & Mid(LongDateToConvert, 5, 2) & "/" & Left(LongDateToConvert, 4)

                ElseIf sDateFormat = 2 Then
                    dtRtnValue = Left(LongDateToConvert, 4) & "/" & Mid(LongDateToConvert, 5, 2) & "/" & Right(LongDateToConvert, 2)

                End If
                Return DateSerial(CInt(Left(LongDateToConvert, 4)), _
                                  CInt(Mid(LongDateToConvert, 5, 2)), _
                                  CInt(Right(LongDateToConvert, 2)))
            End If

        End If

        On Error GoTo OopsError
        Return CDate(dtRtnValue)

OopsError:

    End Function


#End Region

#Region " Class IDisposable "

    'IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        If Not Me.disposedValue Then

        End If

        Me.disposedValue = True

    End Sub

    ''' <summary>
    ''' The class holds no unmanaged or disposable resources, so disposing only sets disposedValue.
    ''' GC.SuppressFinalize tells the runtime that no finalization work remains for this instance.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose

        Dispose(True) 'true: safe to free other objects
        GC.SuppressFinalize(Me)

    End Sub

    ''' <summary>
    ''' Set to True by the first Dispose call, so later calls see the object as already disposed.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls


#End Region

End Class
