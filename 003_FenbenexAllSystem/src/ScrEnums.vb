''' <summary>
''' Declares a COM-visible class that holds no state and only groups nested enumerations shared
''' across the program; the ComClass attribute ties it to three fixed GUIDs for COM registration.
''' </summary>
<ComClass(ScrEnums.ClassId, ScrEnums.InterfaceId, ScrEnums.EventsId)>
Public Class ScrEnums

#Region "COM GUIDs"
    ''' <summary>
    ''' These identifiers must stay unchanged, since COM clients locate the class and its interfaces
    ''' by them.
    ''' </summary>
    Public Const ClassId As String = "640cf15a-9746-4712-9922-01392cdfa2b3"
    Public Const InterfaceId As String = "73c6ac07-8b11-40d9-95c8-4e9ed84e3bc4"
    Public Const EventsId As String = "c4337865-ef53-4ba3-807d-195524faa283"
#End Region

    ''' <summary>
    ''' COM creation needs a public parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Enum ValidationResultsEnum
        NoChange = 0
        Add = 1
        Change = 2
        Delete = 3
        ''' <summary>
        ''' Values are explicit and gapped (10, 20, 99); keep existing numbers when adding members,
        ''' as they are what callers see.
        ''' </summary>
        MustBeSuccessful = 99
    End Enum

    Public Enum ActionEnum
        Prevent = 1
        Change = 2
        Validate = 3
        DefaultValue = 4
    End Enum

    Public Enum ModeEnum
        None = 0
        Add = 1
        Change = 2
        Delete = 3
        Clearing = 4
        Leaving = 5
        Populating = 6
        ExecutingTrx = 10
        AddRepetitive = 20
    End Enum

    Public Enum GridModeEnum
        None = 0
        Add = 1
        Change = 2
        Delete = 3
        Clearing = 4
        Leaving = 5
        Populating = 6
        ExecutingTrx = 10
        ItemValidated = 20
    End Enum

    Public Enum ControlTypesEnum
        None = 0
        TextBox = 1
        ComboBox = 2
        DateEdit = 3
        TextBoxSearch = 4
        NumberTextBox = 5
        CheckEdit = 6
    End Enum

    Public Enum QueryResultTypeEnum
        NotUsed = 0
        RecordFound = 1
        RecordNotFound = 2
    End Enum

    Public Enum ResponseTypeEnum
        None = 0
        Question = 1
    End Enum

    Public Enum RuleTypeEnum
        Screen = 1
        Database = 2
    End Enum

End Class
