' Holds the database handles and one instance each of the order, payment, receipt and session
' modules, so other code can reach them through a single object. The constructor builds every
' module from the same CDBUtil and MySqlConnection, so they all work through one connection. Only
' the order and payment modules also receive the web-service flag. Table-zone settings are built
' last, from the shared program-property list.
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports POSTypeClass
Imports System.Data
Imports POSManageOrderModule
Imports POSSessionModule.POSSessionModule
Imports POSPrintReceiptModule.POSReceipt
Class ClassGlobalVariable
    ''' <summary>
    ''' The same CDBUtil is handed to every module built in the constructor.
    ''' </summary>
    Friend POSDBUtil As CDBUtil 'dbConnection
    '==== Database Connection ========================================
    Friend POSConn As MySqlConnection
    '========================================================
    '==== Manage Order Module Class ========================================
    Friend clsManageOrder As POSManageOrderModule.POSManageOrderModule
    '========================================================
    '==== Payment Class ========================================
    Friend clsPayment As POSPaymentModule.POSPayment  'clsPayment
    '========================================================
    '==== Receipt Class ========================================
    Friend clsPrintReceipt As POSPrintReceiptModule.POSReceipt

    '==== Session Class =======================================================
    Friend clsManageSession As POSSessionModule.POSSessionModule
    '==== Default Product Main Price ========================================
    Friend DefaultProductMainPrice As Integer = 1

    ''' <summary>
    ''' Created empty here, and nothing in this class fills it.
    ''' </summary>
    Friend dtDisplayLang As New DataTable

    Friend TableZoneProperty As TableZoneProperty_Data

    '==== Import Data From Web Service ================================
    Friend FromWebService As Boolean

    ''' <summary>
    ''' The handles are stored first, then each module is built with the same dbUtil and conn
    ''' objects.
    ''' </summary>
    Public Sub New(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal isFromWebService As Boolean)
        POSDBUtil = dbUtil
        POSConn = conn
        '==========================================================
        clsManageOrder = New POSManageOrderModule.POSManageOrderModule(dbUtil, conn, isFromWebService)
        clsPayment = New POSPaymentModule.POSPayment(dbUtil, conn, isFromWebService)
        ' The receipt and session modules take only dbUtil and conn, with no web-service flag.
        clsPrintReceipt = New POSPrintReceiptModule.POSReceipt(dbUtil, conn)
        '==== Create Session Class =======================================================
        clsManageSession = New POSSessionModule.POSSessionModule(dbUtil, conn)
        ' Kept so other code can read it; the order and payment modules were already given the
        ' flag directly.
        Me.FromWebService = isFromWebService

        ' Runs last and reads FrontUtil.clsUtilData.POSProgramPropertyList, so that list is used
        ' while this object is being constructed.
        Me.TableZoneProperty = TableZoneProperty_Data.SetTableZoneProperty(pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, 20, ""))

    End Sub

End Class
