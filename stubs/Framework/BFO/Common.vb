' Stand-in for the host framework's selector and customer-extension interfaces (BFO.Common).
Namespace BFO.Common

    ''' <summary>The host's pick-lists. Each returns the chosen row(s), or Nothing on cancel.</summary>
    Public Interface IReportSelect

        Enum ESelectMode
            e_SelMult = 0
        End Enum

        ''' <summary>The pick-list stored under the key (table t_selectsql); filter is an extra SQL condition.</summary>
        Function ShowSelect(selKey As String, conn As ADODB.Connection, connLoc As ADODB.Connection,
                            Optional filter As String = "", Optional reload As Boolean = False, Optional flag As Integer = 0,
                            Optional defValue As String = "", Optional userID As Integer = 0, Optional flag2 As Integer = 0,
                            Optional owner As Object = Nothing, Optional para As Object = Nothing) As Dictionary

        ''' <summary>A one-row pick-list over the given SQL, comma-separated captions and widths (twips).</summary>
        Function ShowSelectStatic(conn As ADODB.Connection, selKey As String, title As String, sql As String,
                                  caps As String, widths As String, Optional reload As Boolean = False,
                                  Optional filter As String = "", Optional flag As Integer = 0, Optional defValue As String = "",
                                  Optional userID As Integer = 0, Optional owner As Object = Nothing) As Dictionary

        ''' <summary>A many-row pick-list; rows matching filter come checked. The checked rows, as edited.</summary>
        Function ShowSelectStaticMult(conn As ADODB.Connection, selKey As String, title As String, sql As String,
                                      caps As String, widths As String, Optional reload As Boolean = False,
                                      Optional filter As String = "", Optional mode As ESelectMode = ESelectMode.e_SelMult,
                                      Optional userID As Integer = 0, Optional owner As Object = Nothing) As Vector

        ''' <summary>A one-row pick-list over rows already in hand, columns as given.</summary>
        Function ShowSelectStaticVect(selKey As String, title As String, rows As Vector,
                                      cols As List(Of Tbl.T_TblListTitle), Optional owner As Object = Nothing) As Dictionary
    End Interface

    ''' <summary>The host's customer extension object.</summary>
    Public Interface ITOPExFunc

        Enum ECheckGroup
            Unknown = 0
        End Enum

        Enum ECheckStatus
            Unknown = 0
        End Enum

        ''' <summary>Called when a form has loaded; puts the customer's sub-function name under "TOPExSubFunc".</summary>
        Sub RptInitData_After(FClassTypeID As Integer, toolStrip As ToolStrip, para As Object, dictResult As Dictionary)

        ''' <summary>The customer's check before a bill is saved; False stops the save.</summary>
        Function BillCheck_SaveBefore(FClassTypeID As Integer, FInterID As Integer, group As ECheckGroup,
                                      status As ECheckStatus, dict As Dictionary) As Boolean
    End Interface

    ''' <summary>The host's bill-header input controls, as handed to customer checks.</summary>
    Public Interface IAxInputToolArray
    End Interface

    ''' <summary>Which host settings dialog CreateTOPGUISelfSet shows.</summary>
    Public Enum TGUISetType
        gstListTitleSet = 5
    End Enum

    ''' <summary>The host's template print.</summary>
    Public Interface ISYNotePrintGRP

        ''' <summary>What to print: the class type, transaction type and one bill id (empty: the rows keyed in t_rptnotefilter).</summary>
        Class Para
            Public FClassTypeID As Integer
            Public FTranType As Integer
            Public FInterID As String = ""

            Public Sub New()
            End Sub

            Public Sub New(owner As Object)
            End Sub
        End Class

        Sub PrintInit(env As Env, para As Para)
        Sub PrintBill(directPrint As Boolean, Optional copies As Integer = -1, Optional showSetup As Boolean = False)
        Sub NoteSetup()
    End Interface

    ''' <summary>The host's grid self-settings dialog.</summary>
    Public Interface ITOPGUISelfSet
        Sub ShowGuiSet(env As Env, setType As TGUISetType, FClassTypeID As Integer, Optional page As Integer = 0,
                       Optional flag As Integer = 0, Optional owner As Object = Nothing)
    End Interface

    ''' <summary>Whether a list column is hidden (T_TblListTitle.FRepHide).</summary>
    Public Enum EHide
        e_NoHide = 0
    End Enum

End Namespace
