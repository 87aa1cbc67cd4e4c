''' <summary>
''' Fetches sales orders through clsQuicken, shows them in a master grid and copies them and their
''' item lines into local tables through clsDatabaseFunctions; activating a master row fills the
''' detail grid from that local copy. A second button pushes the local data to a connected mobile
''' device, while progressBarTimer advances the bar for as long as m_blnIsWorking is set.
''' checkSyncTimer polls the connection state and enables the send button only when a device is
''' connected and orders are loaded. Order matters: the master grid must be bound before
''' SaveUpdateSalesOrder reads its rows, and orders are saved before items because item inserts look
''' up the order's ID by its number.
''' </summary>
Public Class frmSendSO

#Region "Declarations"
    ''' <summary>
    ''' Created with the form; the order fetch and the detail fetch in PopulateSalesOrderDG both go
    ''' through this same instance.
    ''' </summary>
    Dim qi As New clsQuicken
    ''' <summary>
    ''' Set only while SynchToMobileDeviceData runs; progressBarTimer_Tick re-arms itself only while
    ''' this is True, so clearing it on both the normal and the Catch path stops the bar from
    ''' advancing.
    ''' </summary>
    Private m_blnIsWorking As Boolean = False
#End Region

#Region "Methods"
    ''' <summary>
    ''' Populate the Sales Order Listing Grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Function PopulateSalesOrderDG(ByVal dtStart As Date, ByVal dtEnd As Date, ByVal blnEnableDate As Boolean) As Boolean

        Dim ds As DataSet = Nothing
        Dim blnResult As Boolean = True

        Try
            ' Both grids are unbound first so that a failed fetch leaves them empty instead of
            ' showing orders, or one order's lines, from an earlier fetch.
            dgQuickBookSO.DataSource = Nothing
            dgQuickBookSODetails.DataSource = Nothing

            ' The same three arguments go to the detail fetch below, so the order set and the item
            ' set are asked for with the same range and filter flag.
            ds = qi.QBGetSalesOrderDataset(dtStart, dtEnd, blnEnableDate)
            dgQuickBookSO.DataSource = ds
            dgQuickBookSO.DataBind()

            ' A Nothing dataset or an empty first table is not a failure: the function still
            ' returns True, it just hides navigation and the send button (zero rows) or leaves
            ' them as they were (Nothing).
            If Not (ds Is Nothing) Then
                If Not (ds.Tables(0) Is Nothing) Then

                    If (ds.Tables(0).Rows.Count = 0) Then
                        gridNav1.Visible = False
                        btnSendSOToDevice.Enabled = False
                    Else
                        gridNav1.Visible = True
                        gridNav1.MyGrid = dgQuickBookSO
                        ' If no device is connected now, the button stays disabled here;
                        ' checkSyncTimer_Tick enables it later on a new connection, since it
                        ' checks that the grid has rows.
                        If (x_rapi.Connected) Then btnSendSOToDevice.Enabled = True

                        ' SaveUpdateSalesOrder reads the bound grid rows rather than ds, so it
                        ' must come after the DataBind above. Items are saved only if all orders
                        ' saved, because InsertSalesOrderItem needs GetSalesOrderID to find each
                        ' order.
                        blnResult = SaveUpdateSalesOrder()
                        If (blnResult) Then
                            blnResult = SaveUpdateSalesOrderItem(qi.QBGetSalesOrderDetailDataset(dtStart, dtEnd, blnEnableDate))
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors are only logged here; each caller decides whether to show a message, which is
            ' why two entry points wrap this method.
            blnResult = False
            clsUtility.WriteToLogFile("PopulateSalesOrderDG", ex.Message)
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Populate Data Grid for Sales Order Details List
    ''' </summary>
    ''' <param name="strSalesOrderNo"></param>
    ''' <remarks></remarks>
    Private Sub PopulateSalesOrderDetailDG(ByVal strSalesOrderNo As String)
        Dim ds As DataSet = Nothing

        ' Reads from the local tables, not from clsQuicken, so the grid shows what
        ' SaveUpdateSalesOrderItem last wrote for this order number.
        ds = clsDatabaseFunctions.GetSalesOrderDetailDataset(strSalesOrderNo)

        dgQuickBookSODetails.DataSource = ds
        dgQuickBookSODetails.DataBind()

        If Not (ds Is Nothing) Then
            If Not (ds.Tables(0) Is Nothing) Then
                If (ds.Tables(0).Rows.Count = 0) Then

                    gridNav2.Visible = False

                Else
                    gridNav2.Visible = True
                    gridNav2.MyGrid = dgQuickBookSODetails
                End If
            End If
        End If

    End Sub

#End Region

#Region "Form Method"

    Private Sub frmSendSO_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitFormLayout()
    End Sub

    Private Sub InitFormLayout()
        ' Default range is the last week: if today is day 15, start is day 8 and end is day 15.
        dtpkEndDate.Value = Today
        dtpkStartDate.Value = Today.AddDays(-7)
    End Sub

    ''' <summary>
    ''' Same steps as the Get button handler, but for callers that need a result: validation and
    ''' fetch failures are logged and returned as False rather than shown, though ValidateForm
    ''' itself still shows its date-range message box.
    ''' </summary>
    Public Function GetSOFromQuickBook() As Boolean
        Dim blnResult As Boolean = True

        Try

            ' Display Hour Glass
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            lblStatusGetSO1.Visible = True
            lblStatusGetSO2.Visible = True
            ' The fetch runs on the UI thread, so DoEvents and the short sleep let the wait cursor
            ' and status labels paint before it blocks.
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)

            ' Hides any progress left visible from an earlier send to the device.
            UltraProgressBar1.Visible = False
            lblProgressStatus.Visible = False

            If (ValidateForm()) Then
                blnResult = PopulateSalesOrderDG(dtpkStartDate.Value, dtpkEndDate.Value, chkEnableFilter.Checked)
            Else
                blnResult = False
                clsUtility.WriteToLogFile("Get Sales Order", "Check Date Range Filter")
            End If

            'Reset Cursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            lblStatusGetSO1.Visible = False
            lblStatusGetSO2.Visible = False
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)

        Catch ex As Exception

            ' Reset Cursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            System.Windows.Forms.Application.DoEvents()
            blnResult = False
            ' Blank exception messages are not logged; the method still returns False.
            If (ex.Message.Trim.Length > 0) Then
                clsUtility.WriteToLogFile("Error Getting S.O from QuickBook", ex.Message)
            End If
        End Try

        Return blnResult
    End Function

    ''' <summary>
    ''' On an invalid date range nothing further is shown here, because ValidateForm has already
    ''' displayed its own message.
    ''' </summary>
    Private Sub btnGetSOFromQuickBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetSOFromQuickBook.Click
        Try

            ' Display Hour Glass
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            lblStatusGetSO1.Visible = True
            lblStatusGetSO2.Visible = True
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)

            UltraProgressBar1.Visible = False
            lblProgressStatus.Visible = False

            If (ValidateForm()) Then
                If Not PopulateSalesOrderDG(dtpkStartDate.Value, dtpkEndDate.Value, chkEnableFilter.Checked) Then
                    MessageBox.Show("Error Getting S.O from QuickBook! Please check the Logs.", "Error")
                End If
            End If

            'Reset Cursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            lblStatusGetSO1.Visible = False
            lblStatusGetSO2.Visible = False
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Catch ex As Exception
            ' Reset Cursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            System.Windows.Forms.Application.DoEvents()
            If (ex.Message.Trim.Length > 0) Then
                MessageBox.Show("Error Getting S.O from QuickBook: " & ex.Message, "Error")
            End If
        End Try

    End Sub

    Private Function ValidateForm() As Boolean
        Dim blnResult As Boolean = True

        ' Equal dates pass; only an end strictly earlier than the start fails. The check runs even
        ' when chkEnableFilter is off, so disabled pickers holding a reversed range still block
        ' the fetch.
        If (CDate(dtpkEndDate.Value) < CDate(dtpkStartDate.Value)) Then
            blnResult = False
            MessageBox.Show("End Date can not be earlier than Start Date !", "Invalid Date Range", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

        Return blnResult
    End Function

    Private Sub dgQuickBookSO_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles dgQuickBookSO.InitializeLayout
        ' Runs when the grid binds; every column key used here must exist in the dataset returned
        ' by QBGetSalesOrderDataset.
        dgQuickBookSO.DisplayLayout.BorderStyle = CType(11, Infragistics.Win.UIElementBorderStyle)
        ' Hidden rather than removed because SaveUpdateSalesOrder still reads TxnID from the grid
        ' cells when inserting.
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("TxnID").Hidden = True
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderNo").Header.Caption = "Sales Order No #"
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderNo").Width = 120
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderCreatedDate").Header.Caption = "Created Date"
        ' Hidden columns stay in the row cells, and SaveUpdateSalesOrder passes all of them on to
        ' the local tables.
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderCreatedDate").Hidden = True
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderModifiedDate").Header.Caption = "Modified Date"
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderModifiedDate").Hidden = True
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderCustomerFullName").Header.Caption = "Customer"
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderDueDate").Header.Caption = "Due Date"
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderDueDate").Hidden = True
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderDueDate").Width = 100
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderShipDate").Width = 100
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderShipDate").Hidden = True
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderSubTotal").Hidden = True
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderSubTotal").Header.Caption = "Sub Total"
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderSubTotal").Width = 100
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderSubTotal").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderTotalAmount").Header.Caption = "Total Amount"
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderTotalAmount").Width = 150
        dgQuickBookSO.DisplayLayout.Bands(0).Columns("SalesOrderTotalAmount").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
    End Sub

    Private Sub dgQuickBookSODetails_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles dgQuickBookSODetails.InitializeLayout
        ' Keys here follow the local detail dataset, which differs from the fetched item dataset
        ' (ItemNo and ItemDescription here, Barcode and ItemDesc there).
        dgQuickBookSODetails.DisplayLayout.BorderStyle = CType(11, Infragistics.Win.UIElementBorderStyle)

        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("SalesOrderDetailID").Hidden = True

        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemTxnID").Hidden = True
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("SalesOrderID").Hidden = True
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("SalesOrderNo").Hidden = True
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemActualQty").Hidden = True
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("DateStamp").Hidden = True
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemNo").Header.Caption = "Barcode #"
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemNo").Width = 120
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemDescription").Header.Caption = "Description"
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemQty").Header.Caption = "Order Qty"
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemQty").Width = 150
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemInvoicedQty").Header.Caption = "Invoiced Qty"
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemInvoicedQty").Width = 150
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemCode").Header.Caption = "Item No"
        dgQuickBookSODetails.DisplayLayout.Bands(0).Columns("ItemCode").Width = 100
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnSendSOToDevice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSendSOToDevice.Click

        ' Display Hour Glass
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        Try
            ' With no device connected the click does nothing and shows no message.
            If x_rapi.Connected Then
                ' Only Yes proceeds; No and Cancel both leave the device untouched. The Finally
                ' block resets the cursor on every path.
                If MsgBox("Did you synchronize Sales Orders from Mobile Device and Create Invoices?" & vbCrLf & vbCrLf & _
                            "If Not, select 'No'/'Cancel', then Get Sales Orders from Mobile Device first!" & vbCrLf & vbCrLf & _
                            "This action will replace all Data on Mobile Device with QuickBook Data!", MsgBoxStyle.YesNoCancel, "Send S.O to Device") = MsgBoxResult.Yes Then
                    If Not SynchToMobileDeviceData() Then
                        MessageBox.Show("Error Sending S.O to Device! Please check the Logs.", "Error")
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error Sending S.O to Device: " & ex.Message, "Error")
        Finally
            ' Reset Cursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Save Sales Order Data into SQLCE
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SaveUpdateSalesOrder() As Boolean
        Dim blnResult As Boolean = True
        Dim i As Integer

        ' Both deletes take no arguments and run before any row is written; lines go before
        ' orders, the reverse of the save order.
        clsDatabaseFunctions.DeleteSalesOrderDetail()
        clsDatabaseFunctions.DeleteSalesOrder()

        For i = 0 To dgQuickBookSO.Rows.Count - 1
            ' An order number already present locally, for example one appearing twice in the
            ' grid, is updated instead of inserted. TxnID is passed only on insert, so an update
            ' keeps whatever TxnID was stored first.
            If clsDatabaseFunctions.IsSalesOrderExisted(dgQuickBookSO.Rows(i).Cells("SalesOrderNo").Value.ToString) = True Then
                'Update
                If Not clsDatabaseFunctions.UpdateSalesOrder(dgQuickBookSO.Rows(i).Cells("SalesOrderNo").Value.ToString, _
                                                          dgQuickBookSO.Rows(i).Cells("SalesOrderCreatedDate").Value.ToString, _
                                                          dgQuickBookSO.Rows(i).Cells("SalesOrderModifiedDate").Value.ToString, _
                                                          dgQuickBookSO.Rows(i).Cells("SalesOrderCustomerFullName").Value.ToString, _
                                                          dgQuickBookSO.Rows(i).Cells("SalesOrderDueDate").Value.ToString, _
                                                          dgQuickBookSO.Rows(i).Cells("SalesOrderShipDate").Value.ToString, _
                                                          dgQuickBookSO.Rows(i).Cells("SalesOrderSubTotal").Value.ToString, _
                                                          dgQuickBookSO.Rows(i).Cells("SalesOrderTotalAmount").Value.ToString) Then
                    ' Stops at the first failing row; rows written before it stay written, and no
                    ' item lines are saved by the caller.
                    blnResult = False
                    Return blnResult
                End If
            Else

                If Not clsDatabaseFunctions.InsertSalesOrder(dgQuickBookSO.Rows(i).Cells("TxnID").Value.ToString, _
                                                        dgQuickBookSO.Rows(i).Cells("SalesOrderNo").Value.ToString, _
                                                         dgQuickBookSO.Rows(i).Cells("SalesOrderCreatedDate").Value.ToString, _
                                                         dgQuickBookSO.Rows(i).Cells("SalesOrderModifiedDate").Value.ToString, _
                                                         dgQuickBookSO.Rows(i).Cells("SalesOrderCustomerFullName").Value.ToString, _
                                                         dgQuickBookSO.Rows(i).Cells("SalesOrderDueDate").Value.ToString, _
                                                         dgQuickBookSO.Rows(i).Cells("SalesOrderShipDate").Value.ToString, _
                                                         dgQuickBookSO.Rows(i).Cells("SalesOrderSubTotal").Value.ToString, _
                                                         dgQuickBookSO.Rows(i).Cells("SalesOrderTotalAmount").Value.ToString, True) Then
                    blnResult = False
                    Return blnResult
                End If
            End If
        Next
        Return blnResult
    End Function

    ''' <summary>
    ''' Save Sales Order Item Data into SQLCE
    ''' </summary>
    ''' <param name="SalesOrderItemDataset"></param>
    ''' <returns></returns>
    ''' <remarks>Return true unless saving Sales Order Item data fails</remarks>
    Private Function SaveUpdateSalesOrderItem(ByVal SalesOrderItemDataset As DataSet) As Boolean
        ' Returns True for a Nothing dataset, a Nothing first table or zero rows, so an empty item
        ' set never makes PopulateSalesOrderDG fail.
        Dim blnResult As Boolean = True
        Dim drw As DataRow

        If (SalesOrderItemDataset Is Nothing) Then Return True

        If (SalesOrderItemDataset.Tables(0) Is Nothing) Then Return True

        If (SalesOrderItemDataset.Tables(0).Rows.Count = 0) Then Return True

        For Each drw In SalesOrderItemDataset.Tables(0).Rows
            ' Existence is keyed on SalesOrderNo plus ItemCode: if order 1001 has two lines with
            ' ItemCode A, only the first is inserted and the second goes to UpdateSalesOrderItem.
            ' The timestamp is day-first with a 12-hour clock and a culture-supplied AM or PM
            ' designator.
            If clsDatabaseFunctions.IsSalesOrderItemExisted(drw("SalesOrderNo").ToString, drw("ItemCode").ToString) = True Then
                'Update
                If Not clsDatabaseFunctions.UpdateSalesOrderItem(drw("Barcode").ToString, _
                                                         drw("ItemDesc").ToString, _
                                                         drw("ItemQty").ToString, _
                                                         "", _
                                                         drw("SalesOrderNo").ToString, _
                                                         Now.ToString("dd/MM/yyyy hh:mm:ss tt"), _
                                                         drw("ItemInvoicedQty").ToString, _
                                                         drw("ItemCode").ToString) Then
                    blnResult = False
                    Return blnResult
                End If
            Else
                ' GetSalesOrderID looks the order up by number, so SaveUpdateSalesOrder must have
                ' stored it first. TxnLineID is converted with CStr, which throws on a DBNull
                ' value where the other columns become empty strings through ToString; that
                ' exception ends in PopulateSalesOrderDG's handler.
                If Not clsDatabaseFunctions.InsertSalesOrderItem(drw("Barcode").ToString, _
                                                             drw("ItemDesc").ToString, _
                                                             drw("ItemQty").ToString, _
                                                             "", _
                                                             clsDatabaseFunctions.GetSalesOrderID(drw("SalesOrderNo").ToString), _
                                                             drw("SalesOrderNo").ToString, _
                                                             Now.ToString("dd/MM/yyyy hh:mm:ss tt"), _
                                                             CStr(drw("TxnLineID")), _
                                                             drw("ItemInvoicedQty").ToString, _
                                                             drw("ItemCode").ToString) Then
                    blnResult = False
                    Return blnResult
                End If
            End If
        Next
        Return blnResult
    End Function

    ''' <summary>
    ''' Sync Data from Quick Book to Mobile Device
    ''' </summary>
    ''' <remarks></remarks>
    Public Function SynchToMobileDeviceData() As Boolean
        Dim blnResult As Boolean = True
        Try
            lblProgressStatus.Text = "Please Wait ..."
            UltraProgressBar1.Visible = True
            lblProgressStatus.Visible = True
            ' Starts at 2; while m_blnIsWorking is True each progressBarTimer tick adds 2.
            UltraProgressBar1.Value = 2
            System.Windows.Forms.Application.DoEvents()

            m_blnIsWorking = True
            progressBarTimer.Enabled = True

            ' Details are sent only if the order header step succeeds.
            If Not (clsDatabaseFunctions.SynchToMobileSalesOrder) Then
                blnResult = False
            Else
                ' Setting 20 can move the bar back: if ticks had already reached 26, it drops to
                ' 20 and climbs again from there.
                UltraProgressBar1.Value = 20
                System.Windows.Forms.Application.DoEvents()
                If Not (clsDatabaseFunctions.SynchToMobileSalesOrderDetail) Then
                    blnResult = False
                End If
            End If

            ' A failure in either step still reaches this point, so the bar shows 100 and "Done"
            ' while the method returns False; only the Catch path leaves the bar where it stopped.
            m_blnIsWorking = False
            progressBarTimer.Enabled = False

            UltraProgressBar1.Value = 100
            lblProgressStatus.Text = "Done"
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            m_blnIsWorking = False
            progressBarTimer.Enabled = False
            blnResult = False
            clsUtility.WriteToLogFile("SynchToMobileDeviceData", ex.Message)
        End Try
        Return blnResult
    End Function

#End Region

    ''' <summary>
    ''' Only enables or disables the date controls; the Checked value is what PopulateSalesOrderDG
    ''' passes on as the filter flag.
    ''' </summary>
    Private Sub chkEnableFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableFilter.CheckedChanged
        If chkEnableFilter.Checked Then
            lblStartDate.Enabled = True
            lblEndDate.Enabled = True
            dtpkStartDate.Enabled = True
            dtpkEndDate.Enabled = True
        Else
            lblStartDate.Enabled = False
            lblEndDate.Enabled = False
            dtpkStartDate.Enabled = False
            dtpkEndDate.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The timer is disabled for the length of the tick so a slow check or the error message box
    ''' cannot re-enter; both the normal and the Catch paths re-enable it.
    ''' </summary>
    Private Sub checkSyncTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkSyncTimer.Tick
        Try
            checkSyncTimer.Enabled = False

            ' An unchanged Connected state needs no UI change. A new connection enables sending
            ' only when orders are already loaded, and a disconnect always disables it.
            If synchronised = connStatus.Connected Then
            ElseIf synchronised = connStatus.NewConnection Then
                If x_rapi.Connected Then
                    lblDeviceStatus.Text = "Device Connected"
                    If dgQuickBookSO.Rows.Count > 0 Then
                        btnSendSOToDevice.Enabled = True
                    End If
                End If
            ElseIf synchronised = connStatus.JustDisconnected Then
                lblDeviceStatus.Text = "Device Disconnected"
                btnSendSOToDevice.Enabled = False
            Else
                x_Activesync = x_rapi.ActiveSync
                If x_rapi.Connected Then
                    lblDeviceStatus.Text = "Device Connected"
                End If
            End If

            checkSyncTimer.Enabled = True
        Catch ex As Exception
            If (ex.Message.Trim.Length > 0) Then
                MsgBox(ex.ToString)
            End If
            checkSyncTimer.Enabled = True
        End Try
    End Sub

    Private Sub dgQuickBookSO_AfterCellActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgQuickBookSO.AfterCellActivate
        ' Fires on every cell activation, so moving between cells of the same row reloads that
        ' order's lines again.
        If (dgQuickBookSO.ActiveCell Is Nothing) Then Exit Sub
        PopulateSalesOrderDetailDG(dgQuickBookSO.ActiveRow.Cells("SalesOrderNo").Value.ToString)
    End Sub

    Private Sub progressBarTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles progressBarTimer.Tick
        ' Disabled first so the tick cannot overlap itself while DoEvents pumps messages.
        progressBarTimer.Enabled = False
        Dim iValue As Integer = 0
        iValue = UltraProgressBar1.Value

        iValue = iValue + 2

        ' Capped at 98 so only SynchToMobileDeviceData can show 100: 96 becomes 98, and 98 would
        ' be 100 but stays at 98.
        If (iValue >= 100) Then iValue = 98

        UltraProgressBar1.Value = iValue
        System.Windows.Forms.Application.DoEvents()
        ' Re-armed only while the send is running; once m_blnIsWorking is cleared the next tick
        ' lets the timer stop.
        If (m_blnIsWorking) Then progressBarTimer.Enabled = True
    End Sub

End Class
