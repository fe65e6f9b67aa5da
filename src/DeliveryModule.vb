' Manages delivery orders on a POS transaction. It creates the delivery record, copies a saved
' customer address or a member name into it, assigns a dispatcher, records a shop-to-shop
' transfer-out and its cancellation, and builds the delivery list for display. Every routine works
' through the POSDBUtil and POSConn carried by the ClassGlobalVariable argument and reads
' module-wide values such as POSShopID, POSCurrentDate, POSComputerID and POSLangID. Functions
' with a ByRef resultText return False with exception text in it on failure and set it to an empty
' string on success. ListDeliveryTransaction first runs CheckAndSetMemberIDForDeliveryTransaction,
' then reads the rows, then calls InsertDeliveryTransferDetailInDeliveryData for each transferred
' order, using the transfer and shop tables handed to the same query call.
Imports POSMySQL.POSControl
Imports POSTypeClass
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil.clsUtilData
Imports FrontUtil.POSLanguageFunction
Imports POSDBSQLFront.POSUtilSQL
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSMemberStaff
Imports TransferTransAndGenSaleDoc.POSTransferTransactionAndGenerateSaleDocument

Module DeliveryModule
    ''' <summary>
    ''' Loads one saved customer address by customerAddressID and writes its fields, together with
    ''' memberID, deliveryNote and deliveryQuoteTime, into the delivery record keyed by transID and
    ''' transComID. Only the first returned row is used. An empty result returns False with the
    ''' fixed not-found message and writes nothing.
    ''' </summary>
    Friend Function Delivery_UpdateAddressFromCustomerAddress(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, _
                                            ByVal customerAddressID As Integer, ByVal memberID As Integer, _
                                            ByVal deliveryQuoteTime As Integer, ByVal deliveryNote As String, _
                                            ByRef resultText As String) As Boolean
        Dim drAddress As DataTable

        drAddress = GetDeliveryCustomerAddress(clsVariable.POSDBUtil, clsVariable.POSConn, customerAddressID)

        ' The not-found case is checked before the Try, so it never reaches the update call. When
        ' the lookup returns several rows, the rest are ignored.
        If drAddress.Rows.Count = 0 Then
            resultText = "This Customer Address Is Not Found"
            Return False
        Else
            Try
                'Check column null or not
                If IsDBNull(drAddress.Rows(0)("ContactName")) Then
                    drAddress.Rows(0)("ContactName") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("AddressName")) Then
                    drAddress.Rows(0)("AddressName") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("BuildingNo")) Then
                    drAddress.Rows(0)("BuildingNo") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("Floor")) Then
                    drAddress.Rows(0)("Floor") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("RoomNumber")) Then
                    drAddress.Rows(0)("RoomNumber") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("AddressArea")) Then
                    drAddress.Rows(0)("AddressArea") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("AddressNumber")) Then
                    drAddress.Rows(0)("AddressNumber") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("Soi")) Then
                    drAddress.Rows(0)("Soi") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("Moo")) Then
                    drAddress.Rows(0)("Moo") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("Address1")) Then
                    drAddress.Rows(0)("Address1") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("Address2")) Then
                    drAddress.Rows(0)("Address2") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("District")) Then
                    drAddress.Rows(0)("District") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("City")) Then
                    drAddress.Rows(0)("City") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("ZipCode")) Then
                    drAddress.Rows(0)("ZipCode") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("GeneralDirection")) Then
                    drAddress.Rows(0)("GeneralDirection") = ""
                End If
                If IsDBNull(drAddress.Rows(0)("PhoneNumber")) Then
                    drAddress.Rows(0)("PhoneNumber") = ""
                End If

                ' Arguments are positional, so their order must match the update routine's
                ' parameter list; City is passed before District here. The empty string literal
                ' after PhoneNumber is the same on every call, and deliveryNote and
                ' deliveryQuoteTime come last.
                UpdateDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, _
                                      drAddress.Rows(0)("ContactName"), memberID, drAddress.Rows(0)("CustomerID"), drAddress.Rows(0)("AddressName"), _
                                      drAddress.Rows(0)("BuildingNo"), drAddress.Rows(0)("Floor"), drAddress.Rows(0)("RoomNumber"), drAddress.Rows(0)("AddressArea"), drAddress.Rows(0)("AddressNumber"), _
                                      drAddress.Rows(0)("Soi"), drAddress.Rows(0)("Moo"), drAddress.Rows(0)("Address1"), _
                                      drAddress.Rows(0)("Address2"), drAddress.Rows(0)("City"), drAddress.Rows(0)("District"), drAddress.Rows(0)("ProvinceID"), drAddress.Rows(0)("CountryID"), drAddress.Rows(0)("ZipCode"), drAddress.Rows(0)("GeneralDirection"), _
                                      drAddress.Rows(0)("AreaLV1ID"), drAddress.Rows(0)("AreaLV2ID"), drAddress.Rows(0)("AreaLV3ID"), drAddress.Rows(0)("PhoneNumber"), "", deliveryNote, deliveryQuoteTime)

            Catch ex As Exception
                ' Any exception raised during the update ends the call with False and the full
                ' exception text, including a column name the returned table lacks.
                resultText = ex.ToString()
                Return False
            End Try

            resultText = ""
            Return True
        End If
    End Function

    ''' <summary>
    ''' With memberID 0, a plain delivery record is created. Otherwise the record is created from
    ''' the member's data and then given a delivery name of first name, a space and last name, taken
    ''' from the member detail.
    ''' </summary>
    Friend Function AddNewDeliveryTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, _
                                              ByVal memberID As Integer, ByRef resultText As String) As Boolean
        Try
            Dim drMember As DataTable

            If memberID = 0 Then
                POSDBSQLFront.POSManageTransaction.AddNewDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
            Else
                ' The record is created before the member lookup, so a failed lookup or name
                ' update still leaves the new delivery record in place, though the function then
                ' returns False.
                AddNewDeliveryTransactionAddressBaseOnMemberID(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, memberID)
                drMember = GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberID)

                ' If the member is not found, the name update is skipped and the function still
                ' returns True.
                If drMember.Rows.Count <> 0 Then
                    Call UpdateTransactionDeliveryName(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, drMember.Rows(0)("MemberFirstName") & " " & drMember.Rows(0)("MemberLastName"), memberID)
                End If
            End If

        Catch ex As Exception
            resultText = ex.ToString()
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Assigns dispatchID to the target transaction and to every delivery already on that
    ''' dispatcher's current list, so the whole group is written in one batch with one timestamp.
    ''' Example: target (10, 1); the dispatcher already holds (7, 1) and (10, 1). The arrays become
    ''' {10, 7} and {1, 1}, and the update runs twice with a batch size of 2.
    ''' </summary>
    Friend Function UpdateDeliveryDispatcher(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal dispatchID As Integer, ByRef resultText As String) As Boolean
        Dim objTrans As MySqlTransaction
        ' The target is seeded first, so it is always index 0 and is written even when the
        ' dispatcher's list is empty.
        Dim arrTransID() As Integer = {transID}
        Dim arrTransComID() As Integer = {transComID}
        Dim dtData As DataTable = DeliverySQL.GetCurrentDeliveryForThisDispatcher(clsVariable.POSDBUtil, clsVariable.POSConn, dispatchID)
        Dim i As Integer
        Dim strCurDate As String

        For i = 0 To dtData.Rows.Count - 1
            ' A row is skipped only when both TransactionID and ComputerID equal the target, so
            ' the target is never added twice. A transaction with the same ID from another
            ' computer is kept.
            If Not (dtData.Rows(i)("TransactionID") = transID And dtData.Rows(i)("ComputerID") = transComID) Then
                ' ReDim Preserve with the old Length as the new upper bound grows the array by
                ' exactly one, and the row's ID lands in that new last slot. Both arrays grow in
                ' step, so index i always pairs a transaction with its computer.
                ReDim Preserve arrTransID(arrTransID.Length)
                arrTransID(arrTransID.Length - 1) = dtData.Rows(i)("TransactionID")

                ReDim Preserve arrTransComID(arrTransComID.Length)
                arrTransComID(arrTransComID.Length - 1) = dtData.Rows(i)("ComputerID")
            End If
        Next

        ' The timestamp is read once, before the database transaction opens, so every dispatcher
        ' row and the task link receive the identical string.
        strCurDate = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        ' Serializable isolation plus the single Commit mean that all per-delivery updates and the
        ' task-link update take effect together or not at all.
        objTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            For i = 0 To arrTransID.Length - 1
                ' The last argument is the batch size, arrTransID.Length, and it is the same for
                ' every call in the loop.
                DeliverySQL.UpdateDispatcherInDelivery(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, arrTransID(i), arrTransComID(i), dispatchID, strCurDate, arrTransID.Length)
            Next

            'ForAuto Updating
            DeliverySQL.UpdateDispatcherTaskLink(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, dispatchID, arrTransID, arrTransComID, POSShopID, FormatDateForMySQL(POSCurrentDate), strCurDate)

            objTrans.Commit()
        Catch ex As Exception
            ' Rollback undoes every update made so far in this batch, and the caller gets the
            ' exception text.
            objTrans.Rollback()

            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Reconciles the member on each transaction returned by the different-member query. If
    ''' MemberDiscountID is 0 and DeliveryMemberID is not, it writes DeliveryMemberID with the
    ''' member's full name and flag True. Otherwise it writes MemberDiscountID with an empty name
    ''' and flag False. Example: 0 and 42 writes 42 plus the name of member 42; 5 and 42 writes 5; 0
    ''' and 0 writes 0.
    ''' </summary>
    Private Sub CheckAndSetMemberIDForDeliveryTransaction(ByVal clsVariable As ClassGlobalVariable)
        Dim dtData As DataTable
        Dim dtMemberData As DataTable
        Dim i As Integer
        Dim strDeliveryName As String = ""

        dtData = POSTransactionSQL.ListDeliveryTransactionWithDifferentMember(clsVariable.POSDBUtil, clsVariable.POSConn)

        For i = 0 To dtData.Rows.Count - 1
            If dtData.Rows(i)("MemberDiscountID") = 0 And dtData.Rows(i)("DeliveryMemberID") <> 0 Then
                dtMemberData = GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dtData.Rows(i)("DeliveryMemberID"))
                ' A member ID with no detail row is still written, just with an empty delivery
                ' name.
                If dtMemberData.Rows.Count = 0 Then
                    strDeliveryName = ""
                Else
                    strDeliveryName = dtMemberData.Rows(0)("MemberFirstName") & " " & dtMemberData.Rows(0)("MemberLastName")
                End If
                POSTransactionSQL.UpdateMemberForDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, dtData.Rows(i)("TransactionID"), dtData.Rows(i)("ComputerID"), dtData.Rows(i)("DeliveryMemberID"), strDeliveryName, True)
            Else
                strDeliveryName = ""
                POSTransactionSQL.UpdateMemberForDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, dtData.Rows(i)("TransactionID"), dtData.Rows(i)("ComputerID"), dtData.Rows(i)("MemberDiscountID"), strDeliveryName, False)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns how many delivery rows the detail query yields for the current date, shop, status
    ''' list, source type and computer. It passes True in the flag slot, an empty order text and two
    ''' throwaway DataTables. Up to three attempts are made, and each failure is logged through
    ''' InsertErrorDetail.
    ''' </summary>
    Friend Function GetNumberOfDeliveryTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal fromComputerID As Integer, ByVal deliverySourceType As Integer) As Integer
        Dim isError As Boolean
        Dim dtDeliveryHot As DataTable
        Dim count As Integer
        Dim caseItemStatus As String

        ' Evaluates to the text "9, 2, 1", which is passed as the status list argument.
        caseItemStatus = 9 & ", " & 2 & ", " & _
                        1

        count = 0
        isError = False
        dtDeliveryHot = New DataTable
        ' isError is set True only after the query succeeds, so despite its name the loop repeats
        ' while the query keeps failing.
        While (isError = False)
            Try
                dtDeliveryHot = POSTransactionSQL.GetDeliveryTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, FormatDateForMySQL(POSCurrentDate), POSShopID, _
                                                             caseItemStatus, deliverySourceType, True, "", fromComputerID, POSLangID, POSComputerID, _
                                                             New DataTable, New DataTable)
                isError = True
            Catch ex As Exception
                count = count + 1
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At Get Number Of Delivery Transaction For ComputerID = " & POSComputerID & ":" & ex.ToString())
                ' The third failure (count 3) ends the loop with an empty table, so the function
                ' returns 0 rather than throwing. Fail, fail, then succeed returns the real row
                ' count.
                If count > 2 Then
                    dtDeliveryHot = New DataTable

                    Exit While
                End If
            End Try
        End While

        Return dtDeliveryHot.Rows.Count
    End Function

    ''' <summary>
    ''' Replaces deliveryList with one Data_DeliveryTransaction per row from the detail query. The
    ''' steps are: reconcile members, fetch with retry, load the names of all assigned dispatchers
    ''' in one lookup, clean each row, build the object, and attach transfer detail when SourceID is
    ''' not 0. dtDeliveryTransfer and dtAllShop start empty, go into the query call, and are then
    ''' read as lookup tables for transfer details.
    ''' </summary>
    Friend Function ListDeliveryTransaction(ByVal clsVariable As ClassGlobalVariable, ByRef deliveryList As List(Of POSTypeClass.Data_DeliveryTransaction), ByVal deliverySourceType As Integer, _
                                            ByVal orderBy As String, ByVal fromComputerID As Integer, ByRef resultText As String) As Boolean
        Dim isError As Boolean
        Dim dtDeliveryTransfer As DataTable
        Dim dtAllShop As DataTable
        Dim dtDeliveryHot As DataTable
        Dim dtStaffData As DataTable
        Dim delivery As POSTypeClass.Data_DeliveryTransaction
        Dim intMemberDiscountID As Integer
        Dim dtmOrderDateTime As DateTime
        Dim dtmDispatchTime As DateTime
        Dim dtmToCustomerTime As DateTime
        Dim dtmCompleteTime As DateTime
        Dim intDispatchID As Integer
        Dim strDispatchStaffCode As String
        Dim strDispatchFirstName As String
        Dim strDispatchLastName As String
        Dim strDeliveryAddressArea As String
        Dim strDeliveryDistrict As String
        Dim strDeliveryAddressName As String
        Dim intDeliveryQuoteTime As Integer
        Dim drStaff() As DataRow
        Dim i As Integer
        Dim dcReceiptTotalAmount As Decimal
        Dim dcReceiptPayPrice As Decimal

        Dim intRetry As Integer
        Dim strDispatchIDList As String
        Dim caseItemStatus As String

        ' The member reconciliation runs outside the Try below, so its exceptions propagate to the
        ' caller instead of being returned in resultText.
        CheckAndSetMemberIDForDeliveryTransaction(clsVariable)

        caseItemStatus = 9 & ", " & 2 & ", " & _
                        1

        Try
            dtDeliveryTransfer = New DataTable
            dtAllShop = New DataTable
            intRetry = 0

            isError = False
            dtDeliveryHot = New DataTable
            ' This is the same three-attempt retry as the count function. After the third failure
            ' it returns False with that exception text, and deliveryList keeps whatever the
            ' caller passed, because it is only replaced further down.
            While (isError = False)
                Try
                    dtDeliveryHot = POSTransactionSQL.GetDeliveryTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, FormatDateForMySQL(POSCurrentDate), POSShopID, _
                                                                 caseItemStatus, deliverySourceType, _
                                                                 False, orderBy, fromComputerID, POSLangID, POSComputerID, _
                                                                 dtDeliveryTransfer, dtAllShop)
                    isError = True
                Catch ex As Exception
                    intRetry = intRetry + 1
                    InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error At List Delivery Transaction For ComputerID = " & POSComputerID & ":" & ex.ToString())
                    If intRetry > 2 Then
                        resultText = ex.ToString()
                        Return False
                    End If
                End Try
            End While

            Try
                strDispatchIDList = ""
                ' Builds a comma-separated list of non-zero dispatcher IDs for a single staff
                ' lookup. Rows with 3, 0 and 5 give "3, 5, ", and Mid then trims the trailing
                ' comma and space to "3, 5". Repeated IDs stay repeated. With no dispatcher at
                ' all, "-1" is used so the lookup never receives an empty list.
                For i = 0 To dtDeliveryHot.Rows.Count - 1
                    If dtDeliveryHot.Rows(i)("DispatchID") <> 0 Then
                        strDispatchIDList = strDispatchIDList & dtDeliveryHot.Rows(i)("DispatchID") & ", "
                    End If
                Next

                If strDispatchIDList <> "" Then
                    strDispatchIDList = Mid(strDispatchIDList, 1, Len(strDispatchIDList) - 2)
                Else
                    strDispatchIDList = "-1"
                End If

                dtStaffData = GetGroupOfStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strDispatchIDList)
            Catch ex As Exception
                ' If the staff lookup fails, the listing carries on with a table that has no
                ' columns. A row with a dispatcher then fails its StaffID filter and falls into
                ' the inner Catch defaults, while rows without a dispatcher are unaffected.
                dtStaffData = New DataTable
            End Try

            ' The caller's list is replaced only here, after the fetch has succeeded, and each
            ' built delivery is appended in query row order.
            deliveryList = New List(Of Data_DeliveryTransaction)
            For i = 0 To dtDeliveryHot.Rows.Count - 1
                If IsDBNull(dtDeliveryHot.Rows(i)("TransactionName")) Then
                    dtDeliveryHot.Rows(i)("TransactionName") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("QueueName")) Then
                    dtDeliveryHot.Rows(i)("QueueName") = ""
                End If
                ' A null order time becomes Nothing, which for DateTime is the same value as the
                ' Date.MinValue used for the dispatch, to-customer and complete times below, so
                ' callers can test every missing time the same way.
                If Not IsDBNull(dtDeliveryHot.Rows(i)("OrderDateTime")) Then
                    dtmOrderDateTime = dtDeliveryHot.Rows(i)("OrderDateTime")
                Else
                    dtmOrderDateTime = Nothing
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("ProvinceName")) Then
                    dtDeliveryHot.Rows(i)("ProvinceName") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryNote")) Then
                    dtDeliveryHot.Rows(i)("DeliveryNote") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("MemberCode")) Then
                    dtDeliveryHot.Rows(i)("MemberCode") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("MemberFirstName")) Then
                    dtDeliveryHot.Rows(i)("MemberFirstName") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("MemberLastName")) Then
                    dtDeliveryHot.Rows(i)("MemberLastName") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryAddress1")) Then
                    dtDeliveryHot.Rows(i)("DeliveryAddress1") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryAddress2")) Then
                    dtDeliveryHot.Rows(i)("DeliveryAddress2") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryCity")) Then
                    dtDeliveryHot.Rows(i)("DeliveryCity") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryZipCode")) Then
                    dtDeliveryHot.Rows(i)("DeliveryZipCode") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryTelephone")) Then
                    dtDeliveryHot.Rows(i)("DeliveryTelephone") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryMobile")) Then
                    dtDeliveryHot.Rows(i)("DeliveryMobile") = ""
                End If
                If IsDBNull(dtDeliveryHot.Rows(i)("ComputerName")) Then
                    dtDeliveryHot.Rows(i)("ComputerName") = ""
                End If
                ' When SalePrice is null, the receipt's pay price is used. Otherwise six columns
                ' are added together: SalePrice 100, ServiceCharge 10, ServiceChargeVAT 0.7,
                ' OtherIncome 0, OtherIncomeVAT 0 and TransactionExcludeVAT 7 give 117.7. Only
                ' SalePrice is tested for DBNull here.
                If IsDBNull(dtDeliveryHot.Rows(i)("SalePrice")) Then
                    dcReceiptPayPrice = dtDeliveryHot.Rows(i)("ReceiptPayPrice")
                Else
                    dcReceiptPayPrice = dtDeliveryHot.Rows(i)("SalePrice") + dtDeliveryHot.Rows(i)("ServiceCharge") + dtDeliveryHot.Rows(i)("ServiceChargeVAT") + _
                                                    dtDeliveryHot.Rows(i)("OtherIncome") + dtDeliveryHot.Rows(i)("OtherIncomeVAT") + dtDeliveryHot.Rows(i)("TransactionExcludeVAT")
                End If
                ' The total falls back to ReceiptTotalAmount only when TotalAmount is null.
                If IsDBNull(dtDeliveryHot.Rows(i)("TotalAmount")) Then
                    dcReceiptTotalAmount = dtDeliveryHot.Rows(i)("ReceiptTotalAmount")
                Else
                    dcReceiptTotalAmount = dtDeliveryHot.Rows(i)("TotalAmount")
                End If

                ' Failures inside this block do not stop the listing. They reset every value read
                ' here to the defaults in the Catch, and the row is still added. Failures in the
                ' surrounding loop body end the whole call with False.
                Try
                    intMemberDiscountID = dtDeliveryHot.Rows(i)("DeliveryCustomerID")

                    If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryAddressName")) Then
                        dtDeliveryHot.Rows(i)("DeliveryAddressName") = ""
                    End If
                    strDeliveryAddressName = dtDeliveryHot.Rows(i)("DeliveryAddressName")
                    If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryAddressArea")) Then
                        dtDeliveryHot.Rows(i)("DeliveryAddressArea") = ""
                    End If
                    strDeliveryAddressArea = dtDeliveryHot.Rows(i)("DeliveryAddressArea")
                    If IsDBNull(dtDeliveryHot.Rows(i)("DeliveryDistrict")) Then
                        dtDeliveryHot.Rows(i)("DeliveryDistrict") = ""
                    End If
                    strDeliveryDistrict = dtDeliveryHot.Rows(i)("DeliveryDistrict")
                    intDispatchID = dtDeliveryHot.Rows(i)("DispatchID")
                    With dtDeliveryHot.Rows(i)
                        strDispatchStaffCode = ""
                        strDispatchFirstName = ""
                        strDispatchLastName = ""
                        ' Dispatcher code and names are found by matching StaffID in the preloaded
                        ' staff table. If no row matches, they stay empty while DispatchID is
                        ' kept.
                        If .Item("DispatchID") <> 0 Then
                            drStaff = dtStaffData.Select("StaffID = " & .Item("DispatchID"))
                            If drStaff.Length > 0 Then
                                strDispatchStaffCode = drStaff(0).Item("StaffCode")
                                strDispatchFirstName = drStaff(0).Item("StaffFirstName")
                                strDispatchLastName = drStaff(0).Item("StaffLastName")
                            End If
                        End If
                    End With

                    ' Null times are stored back into the row as Date.MinValue before being read,
                    ' so the assignment never sees DBNull.
                    If IsDBNull(dtDeliveryHot.Rows(i)("DispatchTime")) Then
                        dtDeliveryHot.Rows(i)("DispatchTime") = Date.MinValue
                    End If

                    dtmDispatchTime = dtDeliveryHot.Rows(i)("DispatchTime")

                    If IsDBNull(dtDeliveryHot.Rows(i)("ToCustomerTime")) Then
                        dtDeliveryHot.Rows(i)("ToCustomerTime") = Date.MinValue
                    End If

                    dtmToCustomerTime = dtDeliveryHot.Rows(i)("ToCustomerTime")

                    If IsDBNull(dtDeliveryHot.Rows(i)("CompleteTime")) Then
                        dtDeliveryHot.Rows(i)("CompleteTime") = Date.MinValue
                    End If

                    dtmCompleteTime = dtDeliveryHot.Rows(i)("CompleteTime")

                    ' A quote time of 0 is replaced with
                    ' Data_DeliveryTransaction.DEFAULT_QUOTETIME. The Catch below applies the same
                    ' default.
                    intDeliveryQuoteTime = dtDeliveryHot.Rows(i)("QuoteTime")
                    If intDeliveryQuoteTime = 0 Then
                        intDeliveryQuoteTime = Data_DeliveryTransaction.DEFAULT_QUOTETIME
                    End If

                Catch ex As Exception
                    ' The fallback also discards values already read before the failure. For
                    ' example, a dispatcher name found just before a bad CompleteTime is reset to
                    ' empty.
                    intMemberDiscountID = 0
                    intDispatchID = 0
                    intDeliveryQuoteTime = Data_DeliveryTransaction.DEFAULT_QUOTETIME
                    strDeliveryAddressName = ""
                    strDeliveryAddressArea = ""
                    strDeliveryDistrict = ""
                    strDispatchStaffCode = ""
                    strDispatchFirstName = ""
                    strDispatchLastName = ""
                    dtmDispatchTime = Nothing
                    dtmToCustomerTime = Nothing
                    dtmCompleteTime = Nothing
                End Try

                ' Arguments are positional and must match the order of
                ' NewDeliveryTransactionData's parameters. Columns read directly here, such as
                ' TransactionID, MemberID, DeliveryProvince, DeliveryStatus and SourceID, get no
                ' DBNull check.
                delivery = Data_DeliveryTransaction.NewDeliveryTransactionData(dtDeliveryHot.Rows(i)("TransactionID"), dtDeliveryHot.Rows(i)("ComputerID"), _
                                                                               dtDeliveryHot.Rows(i)("TransactionName"), dtDeliveryHot.Rows(i)("QueueName"), _
                                                                               intMemberDiscountID, _
                                                                                dtDeliveryHot.Rows(i)("MemberID"), _
                                                                                dtDeliveryHot.Rows(i)("MemberCode"), dtDeliveryHot.Rows(i)("MemberFirstName"), dtDeliveryHot.Rows(i)("MemberLastName"), _
                                                                                dtDeliveryHot.Rows(i)("DeliveryAddress1"), dtDeliveryHot.Rows(i)("DeliveryAddress2"), strDeliveryAddressName, strDeliveryAddressArea, strDeliveryDistrict, _
                                                                                dtDeliveryHot.Rows(i)("DeliveryCity"), dtDeliveryHot.Rows(i)("DeliveryProvince"), dtDeliveryHot.Rows(i)("ProvinceName"), dtDeliveryHot.Rows(i)("DeliveryZipCode"), _
                                                                                dtDeliveryHot.Rows(i)("DeliveryNote"), dtDeliveryHot.Rows(i)("DeliveryTelephone"), _
                                                                                dtDeliveryHot.Rows(i)("DeliveryMobile"), dtDeliveryHot.Rows(i)("DeliveryStatus"), _
                                                                                dtmOrderDateTime, intDeliveryQuoteTime, _
                                                                                intDispatchID, strDispatchStaffCode, strDispatchFirstName, strDispatchLastName, _
                                                                                dtmDispatchTime, dtmToCustomerTime, dtmCompleteTime, _
                                                                                dcReceiptTotalAmount, dcReceiptPayPrice, dtDeliveryHot.Rows(i)("ComputerName"), dtDeliveryHot.Rows(i)("SourceID"))
                deliveryList.Add(delivery)

                ' Transfer detail is added only for orders whose iSourceID is not 0. It is filled
                ' from the tables returned alongside the delivery rows, so no extra query runs per
                ' row.
                If delivery.iSourceID <> 0 Then
                    InsertDeliveryTransferDetailInDeliveryData(clsVariable, delivery, dtDeliveryTransfer, dtAllShop)
                End If
            Next
        Catch ex As Exception
            resultText = ex.ToString()
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Always resets DeliveryTransferDetail to a new empty instance, then fills it only for source
    ''' 1 or 2 when dtDeliveryTransfer has a row for the same transaction and computer. Source 1
    ''' takes the sending shop from ShopID, the receiving shop from ToShopID, and SendToStatus and
    ''' SendTime from the row. Source 2 takes the sending shop from FromShopID and the receiving
    ''' shop from ShopID, with status 0 and no send time.
    ''' </summary>
    Friend Sub InsertDeliveryTransferDetailInDeliveryData(ByVal clsVariable As ClassGlobalVariable, ByRef deliveryData As POSTypeClass.Data_DeliveryTransaction, _
                                                          ByVal dtDeliveryTransfer As DataTable, ByVal dtAllShop As DataTable)

        Dim intFromShopID As Integer
        Dim drData() As DataRow
        Dim dtmSendTime As Date
        Dim intSendToStatus As Integer
        Dim strFromShopName As String
        Dim strToShopName As String
        Dim intToShopID As Integer
        Dim drShop() As DataRow

        deliveryData.DeliveryTransferDetail = New POSTypeClass.Data_DeliveryTransferDetail
        Select Case deliveryData.iSourceID
            Case 1, 2
                ' When several transfer rows match, only the first is used. When none match, the
                ' empty detail set above is kept.
                drData = dtDeliveryTransfer.Select("TransactionID = " & deliveryData.iTransactionID & " AND ComputerID = " & deliveryData.iComputerID)

                If drData.Length = 0 Then
                Else
                    ' Null transfer text fields are replaced with empty strings in the shared
                    ' table, so the constructor below receives strings.
                    If IsDBNull(drData(0)("TransferOutName")) Then
                        drData(0)("TransferOutName") = ""
                    End If

                    If IsDBNull(drData(0)("TransferOutTelephone")) Then
                        drData(0)("TransferOutTelephone") = ""
                    End If

                    If IsDBNull(drData(0)("TransferOutMobile")) Then
                        drData(0)("TransferOutMobile") = ""
                    End If

                    If IsDBNull(drData(0)("TransferOutNote")) Then
                        drData(0)("TransferOutNote") = ""
                    End If

                    Select Case deliveryData.iSourceID
                        Case 1
                            intFromShopID = drData(0)("ShopID")
                            intToShopID = drData(0)("ToShopID")
                            intSendToStatus = drData(0)("SendToStatus")
                            ' A null send time becomes Nothing, the DateTime default.
                            If IsDBNull(drData(0)("SendTime")) Then
                                dtmSendTime = Nothing
                            Else
                                dtmSendTime = drData(0)("SendTime")
                            End If
                        Case 2
                            intFromShopID = drData(0)("FromShopID")
                            intToShopID = drData(0)("ShopID")
                            intSendToStatus = 0
                            dtmSendTime = Nothing
                        Case Else
                            intFromShopID = 0
                            intToShopID = 0
                            intSendToStatus = 0
                            dtmSendTime = Nothing
                    End Select

                    strFromShopName = ""
                    ' The current shop's name comes from POSShopProperty("ProductLevelName"); any
                    ' other shop is looked up by InventoryID in dtAllShop, and an unknown ID
                    ' leaves the name empty. Example: POSShopID 3 with a transfer from 3 to 8
                    ' takes the sending name from the property and the receiving name from the row
                    ' whose InventoryID is 8.
                    If intFromShopID = POSShopID Then
                        'This shop
                        strFromShopName = POSShopProperty("ProductLevelName")
                    Else
                        drShop = dtAllShop.Select("InventoryID = " & intFromShopID)

                        If Not drShop.Length = 0 Then
                            strFromShopName = drShop(0)("InventoryName")
                        End If
                    End If

                    strToShopName = ""
                    If intToShopID = POSShopID Then
                        'This shop
                        strToShopName = POSShopProperty("ProductLevelName")
                    Else
                        drShop = dtAllShop.Select("InventoryID = " & intToShopID)

                        If Not drShop.Length = 0 Then
                            strToShopName = drShop(0)("InventoryName")
                        End If
                    End If

                    ' This replaces the empty instance assigned at the start, so a matched
                    ' transfer always ends with a fully populated detail.
                    deliveryData.DeliveryTransferDetail = Data_DeliveryTransferDetail.NewDeliveryTransferData(deliveryData.iTransactionID, deliveryData.iComputerID, _
                                                                                                              deliveryData.iSourceID, drData(0)("TransferOutName"), _
                                                                                                              drData(0)("TransferOutTelephone"), drData(0)("TransferOutMobile"), _
                                                                                                             drData(0)("TransferOutNote"), intFromShopID, strFromShopName, _
                                                                                                             intToShopID, strToShopName, intSendToStatus, dtmSendTime)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Marks a transaction as a transfer-out to toShopID. It creates the delivery record if none
    ''' exists, sets its source ID to 1, then adds or updates the transfer-out row with POSShopID as
    ''' the sending shop. No database transaction wraps these three calls, so a failure in a later
    ''' call leaves the earlier writes in place.
    ''' </summary>
    Public Function SetDeliveryTransferOutTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal toShopID As Integer, _
                                                      ByVal transferOutName As String, ByVal transferOutTelephone As String, ByVal transferOutMobile As String, _
                                                      ByVal transferOutNote As String, ByRef resultText As String) As Boolean
        Try
            If Not IsDeliveryTransactionExist(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID) Then
                POSDBSQLFront.POSManageTransaction.AddNewDeliveryTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
            End If

            ' Source ID 1 is the case InsertDeliveryTransferDetailInDeliveryData reads with ShopID
            ' as the sender and ToShopID as the receiver.
            DeliverySQL.UpdateDeliverySourceID(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, 1)

            DeliverySQL.AddOrUpdateDeliveryTransferOutTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, POSShopID, _
                                                      toShopID, transferOutName, transferOutTelephone, transferOutMobile, transferOutNote)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Cancels a pending transfer-out send. The send-to status is set to 99 with the server time,
    ''' then the record is moved to the real tables. Both steps share one serializable transaction,
    ''' so either both take effect or neither does.
    ''' </summary>
    Public Function CancelSendFromDeliveryTransferOut(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByRef resultText As String) As Boolean
        Dim objTrans As MySqlTransaction
        Dim strCurrentDateTime As String

        ' The server time is read before the transaction opens, and that single value is used for
        ' the status update.
        strCurrentDateTime = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        objTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            DeliverySQL.UpdateSendToStatusForDeliveryTransferOut(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, _
                                                                    transID, transComID, 99, strCurrentDateTime)
            ' ================================================================================
            ' Transfer Trans from Front To Real Table
            TransferDeliveryTransferOutFromFrontToRealTable(clsVariable.POSDBUtil, clsVariable.POSConn, objTrans, transID, transComID)
            ' Commit happens only after both the status update and the move succeed. Any exception
            ' rolls both back and returns its text.
            objTrans.Commit()
        Catch ex As Exception
            objTrans.Rollback()

            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

End Module
