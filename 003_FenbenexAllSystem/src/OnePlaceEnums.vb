''' <summary>
''' Keeps the program's shared enumerations in one class and adds a way to attach a text code to an
''' enum member. The nested StringValue attribute stores a string, and GetStringValue reads it back
''' by reflection on the member's field. In this class only OeGridEvent members carry that
''' attribute, so GetStringValue gives an empty string for members of every other enum here.
''' </summary>
Public Class OnePlaceEnums
    Public Shared Function GetStringValue(ByVal value As [Enum]) As String
        Dim stringValue As String = String.Empty

        ' The field is found by the member's name from ToString. GetCustomAttributes with a type
        ' argument returns an array of that attribute type, which is what lets the DirectCast to
        ' StringValue() succeed.
        Dim attrs As StringValue() = DirectCast(value.[GetType]().GetField(value.ToString()).GetCustomAttributes(GetType(StringValue), False), StringValue())

        ' A member without the attribute yields an empty array, so the result stays String.Empty;
        ' otherwise the first attribute's text is used.
        If attrs.Length > 0 Then
            stringValue = attrs(0).Value
        End If

        Return stringValue
    End Function

    Public Class StringValue
        Inherits Attribute

        Private c_sValue As String

        Public Sub New(ByVal svalue As String)
            c_sValue = svalue
        End Sub

        Public ReadOnly Property Value() As String
            Get
                Return c_sValue
            End Get
        End Property

    End Class

    Public Enum ControlTypesEnum
        None
        TextBox
        ComboBox
        DateEdit
        TextBoxSearch
        NumberTextBox
        CheckEdit
        AdvancedDateCombo
        SpinEdit
    End Enum

    Public Enum DesignModeEnum
        None
        Layout
        Control
    End Enum


    Public Enum DocumentType
        Crystal
        NiceLabel
    End Enum

    Public Enum LicenseType
        None
        NamedUser
        WebUser
    End Enum

    Public Enum MassChangeTypeEnum
        Main
        Detail
        ''' <summary>
        ''' Main and Detail take 0 and 1 by position, so Both is 5 and the values 2 to 4 have no
        ''' name.
        ''' </summary>
        Both = 5
    End Enum

    Public Enum OeGridEvent
        ''' <summary>
        ''' These texts are what GetStringValue returns, e.g. OeGridEvent.LineChange (4) gives
        ''' "CHANGE" and OrderHeader (8) gives "OE_HEADER".
        ''' </summary>
        <OnePlaceEnums.StringValue("ADD")>
        Add = 1
        <OnePlaceEnums.StringValue("BEFORE_ADD")>
        BeforeAdd = 2
        <OnePlaceEnums.StringValue("AFTER_ADD")>
        AFterAdd = 3
        <OnePlaceEnums.StringValue("CHANGE")>
        LineChange = 4
        <OnePlaceEnums.StringValue("DELETE")>
        LineDelete = 5
        <OnePlaceEnums.StringValue("BEFORE_DELETE")>
        BeforeLineDelete = 6
        <OnePlaceEnums.StringValue("AFTER_DELETE")>
        StagePAFterLineDelete = 7
        <OnePlaceEnums.StringValue("OE_HEADER")>
        OrderHeader = 8
    End Enum


    Public Enum RecordType
        Restriction
    End Enum

    Public Enum SearchType
        All
        Transaction
        StoredProcedure
        ExternalControl
        CrystalReport
        NiceLabel
    End Enum

    Public Enum UserSecurityLevel
        Undefined = -1
        ViewOnly = 0
        Administrator = 50
        Developer = 80
        FenbenexDeveloper = 99
    End Enum

    Public Enum ViewSynchronizeMode
        Linked
        Pinned
    End Enum

    Public Enum ViewTypesEnum
        Grid
        Pivot
        ''' <summary>
        ''' Grid and Pivot are 0 and 1, so the numbering skips 2 before PivotAndGraph.
        ''' </summary>
        PivotAndGraph = 3
        GridAndDialog = 4
        Dialog = 5
        HeaderDetail = 6
        Panel = 7
        ProcessGrid = 8
        PopGantt = 9
        Graph = 10
        Search = 11
        Form = 12
        Calendar = 13
        Crystal = 14
        Dashboard = 15
        Explorer = 16
        Gauge = 17
        ExternalControl = 18
        ObjectTransaction = 19
        DataQuery = 20
        StoredProcedure = 21
        Summary = 22
        OutlookGroup = 23
        NiceLabel = 24
        ObjectEvent = 30
        SqlScript = 32
        AnalyticDashboard = 33
        WinForm = 90
        Button = 99
        OeLineGrid = 33
        Gantt = 34
        QuickSearch = 35
        PickPack = 100
    End Enum

End Class
