Partial Module mdlGlobal

    ''' <summary>
    ''' Evaluated once, when the module is first used. Path.GetTempPath returns the folder with a
    ''' trailing directory separator, so a file name can be appended to it directly.
    ''' </summary>
    Public gTempPath As String = IO.Path.GetTempPath()
    Public gOutletID As Long
    ''' <summary>
    ''' The string globals here start as "" rather than Nothing, so methods such as Trim or Length
    ''' can be called on them before any code assigns them.
    ''' </summary>
    Public gOutletName As String = ""
    ''' <summary>
    ''' Starts at -1, a value that no list index takes. gPrevDatabase is the only other numeric
    ''' global that starts at -1.
    ''' </summary>
    Public gOutletIndex As Integer = -1
    Public gOuletCount As Integer
    ''' <summary>
    ''' Created when the module loads and shared by the whole program, so filling or clearing it
    ''' changes it for every form that reads it.
    ''' </summary>
    Public g_oulet_name_list As New List(Of String)
    Public gOveridePrefix As String = ""
    Public OUTLETPREFIX As String = ""
    Public gOutletFilter As String = ""
    Public gOutletFilterName As String = ""
    Public gFilterActivityID As Long
    Public gFilterActivityOrgID As Long
    ''' <summary>
    ''' Both XML documents exist from the start but hold no nodes until something loads them. A
    ''' query on them finds nothing rather than failing on Nothing.
    ''' </summary>
    Public gDEXReferenceData As New Xml.XmlDocument
    Public gOutletActivityData As New Xml.XmlDocument
    Public RemapList As New List(Of ActivityRemap)

    Public gReportStartDate As String = ""
    Public gReportEndDate As String = ""
    Public gReportStartReportPeriodDate As String = ""
    Public gReportEndReportPeriodDate As String = ""
    Public gReportAccessOtherService As Boolean
    Public gFilterSQL As String = ""
    Public gFilterGroupSQL As String = ""
    Public gFilterDescription As String = ""
    Public gGenericFilterDate As String = ""
    Public gStreetFilter As String = ""
    Public gExcelReport As String = ""
    Public gHTMLMode As Boolean
    Public gIncludeRelatedCount As Boolean
    Public gCustomReportFields As String = ""
    Public gClientCountSetting As String = ""
    Public gUniqueSessionItem As Boolean
    Public gNoGroupsER As Boolean
    Public gDuplicateClientScore As Boolean
    Public gDeIdentifyALLClients As Boolean
    Public gDexFilePath As String = ""
    Public gMaleNameList As String = ""
    Public gDateNow As String = ""

    Public gVersionDatabase As Double
    Public gVersionServer As Double
    Public gComputerName As String = ""
    Public gLanguage As String = ""
    Public gOrgName As String = ""
    Public gCountry As String = ""
    Public gUsername As String = ""
    Public gEmployeeMode As Integer
    Public gBackupPassword As String = ""
    Public gBackupPassword2 As String = ""
    Public gEmail2SMS As String = ""
    Public gPrinterName As String = ""
    Public gDefaultPrinter As String = ""
    Public gListOfPrinters As New List(Of String)
    Public gPublicDomain As Boolean
    Public gOverideDateCheck As Boolean
    Public gTimeBetweenServerResonse As Long
    Public gLaunchUpdate As Integer
    ''' <summary>
    ''' Typed Object, so any value can be stored in it. It is Nothing until assigned.
    ''' </summary>
    Public gInitCheck As Object
    Public gAppInitialized As Boolean
    Public gInTimer As Boolean
    ''' <summary>
    ''' Date fields start at Date.MinValue until assigned, so a time span measured from one of them
    ''' before it is set is very large.
    ''' </summary>
    Public gPrevUserLogTime As Date
    Public gPrevBackupTime As Date
    Public gMessagesIsOn As Integer
    ''' <summary>
    ''' An Integer, not a Boolean. After the settings dialog saves with its log box ticked, the
    ''' tests read 1 here.
    ''' </summary>
    Public gLogIsOn As Integer
    Public gClaimRecord As Integer
    Public gDefaultShareService As Integer
    Public gViewedMessages As Boolean
    Public gNewCalendarItem As Boolean
    Public gPlannerName As String = ""

    Public gSyncDateTime As String = ""
    Public gSyncTDateTime As String = ""
    Public gSyncTableDateTime As String = ""
    Public gRunningRecieveSyncFile As Boolean
    Public gNewFileSyetm As Boolean
    Public gNoConnect As Boolean
    Public gPrevDatabase As Integer = -1
    Public gLocalMainOpen As Boolean
    Public gLocalFileOpen As Boolean
    ''' <summary>
    ''' The only Boolean global that starts True; all the others start False.
    ''' </summary>
    Public FirstConnect As Boolean = True
    Public gEncryptChar As String = "|"
    Public QKey As String = ""

    Public gPreloading As Integer
    Public gLoadingForm As Boolean
    Public gNoUodateGroup As Boolean
    Public gNoReset As Boolean
    Public gNoControlResize As Boolean
    Public gEditDSS As Boolean
    Public gEditTable As String = ""
    Public gOpenForm As String = ""
    Public gCurrentFieldGroup As String = ""
    Public gCopyFromSearch As Boolean
    Public gUpdateClientMessage As String = ""
    Public gUpdateDSSResource As Boolean
    Public gDefaultClient As Boolean
    Public gGeneric As Integer
    ''' <summary>
    ''' Nothing until a list view is assigned, so reading its members before then throws
    ''' NullReferenceException.
    ''' </summary>
    Public gListView As ListView
    Public gIDSelected As Long
    Public gClientClick As Boolean
    Public gNewClient As Integer
    Public gCreatedFromFind As Boolean
    Public gCreateNewRelated As Boolean
    Public gLinkGroupID As Long
    Public gRelatedGroupID As Long
    Public gServiceID As Long
    Public gGroupServiceID As Long
    Public gSessionID As Long
    Public gSessionAutoID As Long
    Public gSessionUpdateCount As Integer
    Public gDateClone As Date

    ''' <summary>
    ''' Numbered from 0, so an unset MessageType variable holds mInformation.
    ''' </summary>
    Public Enum MessageType
        mInformation = 0
        mError = 1
    End Enum

    ''' <summary>
    ''' The Encrypt argument of InputAdd / InputGet: 0 plain, 1 the second key, 2 the main key.
    ''' </summary>
    Public Enum EncrptChar
        Normal = 0
        Scrambled = 1
    End Enum

    ''' <summary>
    ''' Numbered from 1, so an unset INPUTEnum variable (0) matches neither member.
    ''' </summary>
    Public Enum INPUTEnum
        InputNText = 1
        InputData = 2
    End Enum

    ''' <summary>
    ''' These match the FormType numbers the tests pass to LoadFromDatabase: 1 for tclientdetails, 2
    ''' for service forms, 3 for the Resources form.
    ''' </summary>
    Public Enum EnumFormType
        Client = 1
        Session = 2
        Resource = 3
    End Enum

    Public Enum tCustomFormType
        emClientForm = 1
        emSupportForm = 2
    End Enum

    ''' <summary>
    ''' gEditMode is 0 while forms are used and 1 while they are designed.
    ''' </summary>
    Public Enum tEditMode
        emAdd = 0
        emEditmode = 1
    End Enum

    ''' <summary>
    ''' The same values of gEditMode: CustomForm shows the design buttons on Search.
    ''' </summary>
    Public Enum EnumEditMode
        Add = 0
        Search = 1
    End Enum

    ''' <summary>
    ''' A ticked box is stored as GetBoolStr(True), "-1".
    ''' </summary>
    Public Enum tPosNeg
        emPositive = -1
    End Enum

    Public Enum tAccessLevel
        emReadOnly = 1
    End Enum

End Module

Module Constants
    ''' <summary>
    ''' This is 1, not the -1 of tPosNeg.emPositive, so the two "yes" values cannot stand in for
    ''' each other in stored data.
    ''' </summary>
    Public Const cDBYes As Integer = 1
End Module
