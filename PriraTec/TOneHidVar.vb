Option Explicit On

''' <summary>
''' Wraps one HID report variable held by the ActiveX HID agent. DoCreate records the report type,
''' usage page, usage and name that identify the variable. Bind looks these up in an agent and
''' caches the variable's index, report index, interface handle, limits and flags, and UnBind sets
''' the indices back to -1. Value and scale-mode access is forwarded to the agent by variable index,
''' while Update reads or sends the whole report that holds the variable. The agent works through a
''' current-variable and current-report number that any call may change, so each method sets that
''' number just before the call that depends on it. Errors go to RaiseError with MyUnhandledError and
''' the method's name, and the method then returns whatever result it had already assigned.
''' </summary>
Friend Class TOneHidVar
	' reports' vs ...
	'  read/write/readwrite...
	'collections or records or classic array.... that is the question....
	'variables can be bound to a hid agent that has already enumerated
	
	'variable docs, avail thru web site
	
	'interpret travels bet dev and app... integers only?
	
	'field widths etc.... bit count.... varies
	
	'use elvis to find key attributes of a variable
	'classes: variable > array > track A >
	
	
	'NOTES/QUESTIONS: (21mar03 meeting)
	'  CLASS: one report... many reports > a report...
	
	
	'----   hid agent has high level fcns that orchestrate interaction with devices via drivers.
	'                 It is pretty lassy, though, on attribute level read and write fcns....
	
	' make a sub variable smaller layer of functionality...
	'     this var level layer will be writen using funcntions in the hid agent
	'
	'   this operates at a lower baud rate dont use this at high speed
	' hid agent (OS levels) > elvis > variable classes > arrays >
	
	
	
	' ----  description of varaible for app level
	' binding
	
	
	'----  relationships
	' abstract array has ... reports
	' a double buffered report has...
	' a report has...
	' ...variables
	' a variable has... attributes
	
	' OR A PIPELINE where
	' variable belongs to pipeline
	' pipeline
	
	'a pipeline >
	
	' variable as a starting point
	'   (bind to agent)
	'pipeline is ordered by address
	'pipeline is ordered via static addresses or bound to a collection object
	' that can be dynamic
	
	
	
	'report type belongs to array groups
	
	'is an array a subclass of a report?
	
	
	' Variables ... in the pipeline wait for the array object to perform I/O
	'  the reports themselves orchestrate the low level (high payoff) stuff
	
	'abstraction model for sending data to a device is Do
	'                                                          IO
	'                                                          Process
	
	
	'the pipeline is like a comm port instance
	'its a high speed and efficient process/channel.... to talk to a device or to the device driver
	' What is the variable watcher? why lose efficiency?
	'in COM app
	'vb 6 app
	'PAST concept
	
	'IO includes read write... array
	
	
	' Expecting one report...
	
    Private mlClassDebugID As Integer

    ''' <summary>
    ''' Caller-owned value; this class only stores it and returns it through Tag.
    ''' </summary>
    Private FTag As Integer
    ''' <summary>
    ''' Agent variable number from FindAVar. It is -1 while unbound, and in that state every value
    ''' and scale-mode call is skipped.
    ''' </summary>
    Private FVarIndex As Integer
    ''' <summary>
    ''' Report type given to DoCreate. Bind uses it as a search key, and Update uses it to choose
    ''' between reading and sending.
    ''' </summary>
    Private FRptType As Short
    ''' <summary>
    ''' Usage and usage page from DoCreate. Together with FRptType they form the key that Bind
    ''' passes to FindAVar.
    ''' </summary>
    Private FUsageID As Integer
    Private FUsagePage As Integer

    ''' <summary>
    ''' Interface handle read at Bind; UnBind leaves it at its last value.
    ''' </summary>
    Private FHidHandle As Integer
    ''' <summary>
    ''' Report that holds this variable. It is -1 until Bind, and Update does nothing while it is
    ''' negative.
    ''' </summary>
    Private FRptIndex As Integer
    ''' <summary>
    ''' Caller-chosen ID from DoCreate; neither Bind nor UnBind changes it.
    ''' </summary>
    Private FVarIdentity As Integer

    ''' <summary>
    ''' Logical and physical limits cached by Bind and zeroed by UnBind.
    ''' </summary>
    Private FLogMax As Integer
    Private FLogMin As Integer
    Private FPhysMax As Integer
    Private FPhysMin As Integer


    Private FSizeInBits As Integer

    Private FUnitsCode, FUnitExp As Integer

    ''' <summary>
    ''' Agent passed to Bind. It is kept even when the lookup fails and after UnBind, so it can be
    ''' set while the object is unbound.
    ''' </summary>
    Private MyAgent As AxHIDagentXControl1.AxHIDagentX

    Private FVarName As String
    Private FStringDescriptor As String

    ''' <summary>
    ''' Attribute flags cached by Bind. UnBind does not reset them, so after UnBind they still
    ''' describe the last bound variable.
    ''' </summary>
    Private FAbsNotRel As Boolean
    Private FAryNotVar As Boolean
    Private FBitsNotBuf As Boolean
    Private FHasNullState As Boolean
    Private FLinear As Boolean
    Private FNoPrefState As Boolean
    Private FNoWrap As Boolean
    Private FVolatile As Boolean
    Private FIsButton As Boolean


    ''' <summary>
    ''' Sets the lookup key and name that Bind uses, so it must run before Bind. It must also run
    ''' again after UnBind, which blanks the name that Bind passes to SetVarName.
    ''' </summary>
    Public Sub DoCreate(ByRef MyRptType As Integer, ByRef MyUsgPage As Integer, ByRef MyUsg As Integer, ByRef MyID As Integer, ByRef MyName As String)
        FRptType = MyRptType
        FUsagePage = MyUsgPage
        FUsageID = MyUsg
        FVarIdentity = MyID
        FVarName = MyName
    End Sub

    Public ReadOnly Property VarIdentity() As Integer
        Get
            VarIdentity = FVarIdentity
        End Get
    End Property

    ''' <summary>
    ''' When unbound, the getter returns 1 and the setter does nothing. SetCurrentVarNum comes first
    ''' because the agent's ScaleMode calls act on its current variable, which any other call may
    ''' have moved.
    ''' </summary>
    Public Property ScaleMode() As Integer
        Get
            ScaleMode = 1
            If Me.IsBound() Then
                MyAgent.SetCurrentVarNum(FVarIndex)
                ScaleMode = MyAgent.GetCurrentVar_ScaleMode()
            End If
        End Get
        Set(ByVal Value As Integer)
            If Me.IsBound() Then
                MyAgent.SetCurrentVarNum(FVarIndex)
                MyAgent.SetCurrentVar_ScaleMode(Value)
            End If
        End Set
    End Property

    Public Property Tag() As Integer
        Get
            Tag = FTag
        End Get
        Set(ByVal Value As Integer)
            FTag = Value
        End Set
    End Property


    Public Property BoolValue() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' When unbound, reads give 0 and writes are dropped. Unlike ScaleMode, these agent calls take
    ''' FVarIndex directly, so no current variable is set.
    ''' </summary>
    Public Property UnScaledValue() As Integer
        Get
            UnScaledValue = 0
            If Me.IsBound() Then
                UnScaledValue = MyAgent.GetUnscaledValue(FVarIndex)
            End If
        End Get
        Set(ByVal Value As Integer)
            If Me.IsBound() Then
                MyAgent.SetUnscaledValue((FVarIndex), Value)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Reads 0 when unbound. If the agent call fails, RaiseError runs and the getter still returns
    ''' the 0 assigned first. Update is the method here that calls the agent's report read and send.
    ''' </summary>
    Public Property ScaledValue() As Integer 'AS T
        Get
            'IO Step Read Report > Parse report > variables up datate...
            On Error GoTo PROC_ERR

            ScaledValue = 0
            If Me.IsBound() Then
                ScaledValue = MyAgent.GetScaledValue(FVarIndex)
            End If


PROC_EXIT:
            Exit Property

PROC_ERR:
            RaiseError(MyUnhandledError, "OneHidVar:ScaledValue Property Get")
            GoTo PROC_EXIT

        End Get
        Set(ByVal Value As Integer)
            ' A failed write is passed to RaiseError and is otherwise ignored; writes while
            ' unbound are dropped without notice.
            On Error GoTo PROC_ERR

            'When you perform I/O you have to do that blind
            If Me.IsBound() Then
                MyAgent.SetScaledValue((FVarIndex), Value)
            End If

PROC_EXIT:
            Exit Property

PROC_ERR:
            RaiseError(MyUnhandledError, "OneHidVar:ScaledValue Property Let")
            GoTo PROC_EXIT
        End Set
    End Property

    ''' <summary>
    ''' Returns the number taken from modClassIDGenerator when the object was constructed.
    ''' </summary>
    Public ReadOnly Property ClassDebugID() As Object
        Get
            ClassDebugID = mlClassDebugID
        End Get
    End Property

    ''' <summary>
    ''' These getters return values stored by DoCreate or Bind without calling the agent. VarName
    ''' and the limits are blank or zero after UnBind, while HidHandle keeps its last value.
    ''' </summary>
    Public Function StringDescriptor() As String
        StringDescriptor = FStringDescriptor
    End Function

    Public Function VarName() As String
        VarName = FVarName
    End Function

    Public Function RptIndex() As Integer
        RptIndex = FRptIndex
    End Function

    Public Function VarIndex() As Integer
        VarIndex = FVarIndex
    End Function

    Public Function RptType() As Short
        RptType = FRptType
    End Function


    Public Function Usage() As Integer
        Usage = FUsageID
    End Function

    Public Function UsagePage() As Integer
        UsagePage = FUsagePage
    End Function

    Public Function HidHandle() As Integer
        HidHandle = FHidHandle
    End Function
    Public Function PhysicalMinimum() As Integer
        PhysicalMinimum = FPhysMin
    End Function


    Public Function PhysicalMaximum() As Integer
        PhysicalMaximum = FPhysMax
    End Function

    Public Function LogicalMinimum() As Integer
        LogicalMinimum = FLogMin
    End Function

    Public Function LogicalMaximum() As Integer
        LogicalMaximum = FLogMax
    End Function

    ''' <summary>
    ''' Each flag getter returns the value cached at Bind. If an error occurs, the result stays
    ''' False.
    ''' </summary>
    Public Function IsButton() As Boolean
        On Error GoTo PROC_ERR

        IsButton = FIsButton

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:IsButton Method")
        GoTo PROC_EXIT
    End Function


    Public Function Volatile() As Boolean
        On Error GoTo PROC_ERR

        Volatile = FVolatile

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:Volatile Method")
        GoTo PROC_EXIT
    End Function


    Public Function NoWrap() As Boolean
        On Error GoTo PROC_ERR

        NoWrap = FNoWrap

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:NoWrap Method")
        GoTo PROC_EXIT
    End Function

    Public Function NoPrefState() As Boolean
        On Error GoTo PROC_ERR

        NoPrefState = FNoPrefState

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:NoPrefState Method")
        GoTo PROC_EXIT
    End Function

    Public Function Linear() As Boolean
        On Error GoTo PROC_ERR

        Linear = FLinear

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:Linear Method")
        GoTo PROC_EXIT
    End Function

    Public Function HasNullState() As Boolean
        On Error GoTo PROC_ERR

        HasNullState = FHasNullState

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:HasNullState Method")
        GoTo PROC_EXIT
    End Function

    Public Function BitsNotBuffer() As Boolean
        On Error GoTo PROC_ERR

        BitsNotBuffer = FBitsNotBuf

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:BitsNotBuffer Method")
        GoTo PROC_EXIT
    End Function

    Public Function ArrayNotVariable() As Boolean
        On Error GoTo PROC_ERR

        ArrayNotVariable = FAryNotVar

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:ArrayNotVariable Method")
        GoTo PROC_EXIT
    End Function

    Public Function AbsoluteNotRelative() As Boolean
        On Error GoTo PROC_ERR

        AbsoluteNotRelative = FAbsNotRel

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:AbsoluteNotRelative Method")
        GoTo PROC_EXIT
    End Function

    Public Function SizeInBits() As Short
        On Error GoTo PROC_ERR

        SizeInBits = FSizeInBits

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:SizeInBits Method")
        GoTo PROC_EXIT
    End Function

    Public Function IsBound() As Boolean
        On Error GoTo PROC_ERR

        ' Index 0 is a valid variable, so the test is >= 0. For example, the -1 left by
        ' construction, by UnBind or by a failed FindAVar reads as unbound.
        IsBound = (FVarIndex >= 0)

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:IsBound Method")
        GoTo PROC_EXIT
    End Function


    ''' <summary>
    ''' Reads or sends the whole report that holds the variable, chosen by FRptType: 0 always reads,
    ''' 1 always sends, and 2 reads when DataIn is True and sends when it is False. Any other type,
    ''' or an FRptIndex below 0, returns False without any agent I/O. For example, type 2 with
    ''' DataIn False calls PackAndSendRpt and returns its result.
    ''' </summary>
    Public Function Update(ByVal DataIn As Boolean) As Boolean
        'when you bind variables too the hidagent, you must specify R/W/RW.
        'The report type must match that of the report that the variable is bound to.


        On Error GoTo PROC_ERR

        Update = False
        If FRptIndex >= 0 Then
            ' The report calls below take no index, so the report number is selected here first.
            MyAgent.SetCurrentRptNum((FRptIndex))
            Select Case FRptType
                Case 0
                    Update = MyAgent.ReadAndUnpackRpt() '   the HID agent object performs the unpacking
                Case 1
                    Update = MyAgent.PackAndSendRpt()
                Case 2
                    If DataIn Then
                        Update = MyAgent.ReadAndUnpackRpt()
                    Else
                        Update = MyAgent.PackAndSendRpt()
                    End If
            End Select
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:Update Method")
        GoTo PROC_EXIT

    End Function


    ''' <summary>
    ''' Returns the object to the unbound state, so value calls are skipped and Update returns
    ''' False. The agent, handle and flags stay as they were.
    ''' </summary>
    Public Sub UnBind()
        On Error GoTo PROC_ERR

        FVarIndex = -1
        FRptIndex = -1
        FLogMax = 0
        FLogMin = 0
        FPhysMax = 0
        FPhysMin = 0
        FVarName = ""
        FStringDescriptor = ""


PROC_EXIT:
        Exit Sub

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:UnBind Method")
        GoTo PROC_EXIT

    End Sub


    ''' <summary>
    ''' Looks the variable up by usage page, usage and report type, then caches its attributes. When
    ''' no match is found it returns False and both FVarIndex and FRptIndex are negative.
    ''' </summary>
    Public Function Bind(ByRef AHIDagent As AxHIDagentXControl1.AxHIDagentX) As Boolean
        On Error GoTo PROC_ERR

        Bind = False
        MyAgent = AHIDagent
        FRptIndex = -1

        FVarIndex = MyAgent.FindAVar(FUsagePage, FUsageID, FRptType, False)
        If FVarIndex >= 0 Then
            'use the variable number to get info about the var
            MyAgent.SetCurrentVarNum(FVarIndex)
            ' The CurrentVar_ reads below depend on the SetCurrentVarNum call just above, while
            ' IsButton takes the index directly.
            FHidHandle = MyAgent.CurrentIntf_Handle()
            ' Report index found from the variable index; Update needs it to select the report.
            FRptIndex = MyAgent.FindRptIndex(FVarIndex)
            FAbsNotRel = MyAgent.CurrentVar_AbsNotRel
            FAryNotVar = MyAgent.CurrentVar_ArrayNotVar
            FBitsNotBuf = MyAgent.CurrentVar_BitsNotBuf
            FHasNullState = MyAgent.CurrentVar_HasNullState
            FIsButton = MyAgent.IsButton(FVarIndex)
            FLinear = MyAgent.CurrentVar_Linear
            FLogMax = MyAgent.CurrentVar_LogMax
            FLogMin = MyAgent.CurrentVar_LogMin
            FNoPrefState = MyAgent.CurrentVar_NoPrefState
            FNoWrap = MyAgent.CurrentVar_NoWrap
            FPhysMax = MyAgent.CurrentVar_PhysMax
            FPhysMin = MyAgent.CurrentVar_PhysMin
            FSizeInBits = MyAgent.CurrentVar_SizeInBits
            FStringDescriptor = MyAgent.CurrentVar_StrDescr
            FVolatile = MyAgent.CurrentVar_Volatile
            ' Registers this object's name with the agent under the found index. The next line
            ' then sets scale mode 1, the same value the ScaleMode getter returns when unbound.
            MyAgent.SetVarName(FVarIndex, FVarName)
            MyAgent.SetCurrentVar_ScaleMode(1)
            Bind = True
        End If


PROC_EXIT:
        Exit Function

PROC_ERR:
        RaiseError(MyUnhandledError, "OneHidVar:Bind Method")
        GoTo PROC_EXIT

    End Function


    Private Sub Class_Initialize_Renamed()
        ' Starts unbound: the -1 indices make IsBound False and make Update return False until
        ' Bind succeeds.
        FVarIndex = -1
        FRptIndex = -1
        FHidHandle = 0

        mlClassDebugID = modClassIDGenerator.GetNextClassDebugID
    End Sub
    ''' <summary>
    ''' Runs the initializer so every instance starts unbound with its own debug ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    Private Sub Class_Terminate_Renamed()
    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
