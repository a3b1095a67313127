' Connects this Windows form to an OPC Data Access server created from its ProgID, adds one
' initially inactive group with two word items, and shows their values as the server reports them.
' The Start button creates the server, group and items, keeps the returned handles, and advises
' this form as the group's IOPCDataCallback sink. Read, Write, the Active check box and Exit all
' depend on that setup, and the button enablement enforces that order. Read and Write only queue
' asynchronous requests; results arrive later in OnReadComplete and OnWriteComplete, and
' OnDataChange delivers updates once the check box activates the group. Option Strict Off lets the
' group object be assigned directly to its other interface variables.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Imports OpcRcw.Da
Imports OpcRcw.Comn


''' <summary>
''' Implementing IOPCDataCallback lets the form itself be passed to Advise, so the server calls the
''' four callback methods below on this instance.
''' </summary>
Public Class IBHOPCSample

    Implements OpcRcw.Da.IOPCDataCallback 'Namespace: OpcRcw.Da


    Private m_IBHOPCServer As OpcRcw.Da.IOPCServer = Nothing
    ''' <summary>
    ''' Holds the group object returned by AddGroup. m_IBHOPCItem, m_AsyncIO2 and
    ''' m_ConnectionContainer are later assigned this same object, each viewed through another
    ''' interface, and Exit sets them all to Nothing.
    ''' </summary>
    Private m_IBHOPCGroup As OpcRcw.Da.IOPCGroupStateMgt = Nothing
    Private m_IBHOPCItem As OpcRcw.Da.IOPCItemMgt = Nothing
    Private m_AsyncIO2 As IOPCAsyncIO2 = Nothing

    Private m_ConnectionContainer As OpcRcw.Comn.IConnectionPointContainer = Nothing
    Private m_ConnectionPoint As OpcRcw.Comn.IConnectionPoint = Nothing
    Private m_Callback As OpcRcw.Da.IOPCDataCallback = Nothing 'Namespace: OpcRcw.Da
    ''' <summary>
    ''' Cookie returned by Advise; Exit must pass this same value to Unadvise.
    ''' </summary>
    Private m_dwCookie As Integer = 0

    ''' <summary>
    ''' Passed as the locale to AddGroup, and to GetErrorString when a write result is turned into
    ''' text.
    ''' </summary>
    Private Const iLocale_ID As Integer = &H407
    ''' <summary>
    ''' Incremented before every Read and Write so each request carries a new transaction ID, which
    ''' the server hands back as dwTransid in the completion callbacks.
    ''' </summary>
    Private iTransaction As Integer = 0
    ''' <summary>
    ''' Server-side group handle filled in by AddGroup; every RemoveGroup call uses it.
    ''' </summary>
    Private iServerGroup As Integer = 0
    ''' <summary>
    ''' Client group handle, set to 10 in Start and sent again by SetState whenever the check box
    ''' toggles activity.
    ''' </summary>
    Private iClientGrouphandle As Integer = 0

    ''' <summary>
    ''' Server handles for the two items, filled in from the AddItems results. Read and Write use
    ''' only the first; RemoveItems uses both.
    ''' </summary>
    Private iServerHandle1 As Integer = 0
    Private iServerHandle2 As Integer = 0
    ''' <summary>
    ''' Records whether the group was last set active. The check box handler flips it on each change
    ''' instead of reading the box's Checked value.
    ''' </summary>
    Private iActiveGroup As Boolean = False

    ''' <summary>
    ''' Runs the whole connection setup. A failure at any step lands in the Catch, which only shows
    ''' the exception, so the buttons keep their state and Start can be pressed again.
    ''' </summary>
    Private Sub StartALVOVIKOpc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartALVOVIKOpc.Click
        Try
            'OPCItemError as array for returncode of additem
            Dim ItemRCs() As Integer
            Dim HandlePercentDeadband As GCHandle
            Dim HandleTimeBias As GCHandle

            'Create RenneTo.IBHOPC.DA.1 from its programm ID
            ' CreateObject throws for an unregistered ProgID; the Catch below reports it.
            m_IBHOPCServer = CType(CreateObject("RenneTo.IBHOPC.DA.1"), OpcRcw.Da.IOPCServer)

            ' Each GCHandle.Alloc below boxes its own copy of this zero and pins it, giving
            ' AddGroup fixed addresses for the time bias and the deadband.
            Dim iZero As Integer = 0

            HandleTimeBias = GCHandle.Alloc(iZero, GCHandleType.Pinned)
            HandlePercentDeadband = GCHandle.Alloc(iZero, GCHandleType.Pinned)

            'Init/Add group on alvovik opc server
            iClientGrouphandle = 10
            ' The group starts inactive (0) with a requested rate of 1000 ms, so no OnDataChange
            ' arrives until the check box activates it. Time bias and percent deadband are pinned
            ' zeros. iServerGroup receives the handle later passed to RemoveGroup.
            m_IBHOPCServer.AddGroup("MyIBHOPCGroup", _
                                    0, _
                                    1000, _
                                    iClientGrouphandle, _
                                    HandleTimeBias.AddrOfPinnedObject, _
                                    HandlePercentDeadband.AddrOfPinnedObject, _
                                    iLocale_ID, _
                                    iServerGroup, _
                                    0, _
                                    GetType(OpcRcw.Da.IOPCGroupStateMgt).GUID, _
                                    m_IBHOPCGroup)
            ' Both pointers are passed only to AddGroup, so the handles can be freed as soon as it
            ' returns.
            HandleTimeBias.Free()
            HandlePercentDeadband.Free()


            'Get item management interface of group object
            m_IBHOPCItem = m_IBHOPCGroup


            'Add 2 items
            Dim itemDefs As OPCITEMDEF() = New OPCITEMDEF(2) {}
            ' The array is declared with upper bound 2, so it has three slots; AddItems is told
            ' the count is 2 and reads only the first two. hClient values 1 and 2 are the client
            ' handles the callbacks use to tell the items apart.
            itemDefs(0) = New OPCITEMDEF
            itemDefs(0).szAccessPath = ""
            itemDefs(0).szItemID = "Steuerung1.MW0"
            itemDefs(0).bActive = 1
            itemDefs(0).hClient = 1
            ' VT_UI2 asks the server to deliver each word as an unsigned 16-bit VARIANT.
            itemDefs(0).vtRequestedDataType = VarEnum.VT_UI2
            itemDefs(0).dwBlobSize = 0
            itemDefs(0).pBlob = IntPtr.Zero

            itemDefs(1) = New OPCITEMDEF
            itemDefs(1).hClient = 2
            itemDefs(1).szItemID = "Steuerung1.MW2"
            itemDefs(1).szAccessPath = ""
            itemDefs(1).bActive = 1
            itemDefs(1).vtRequestedDataType = VarEnum.VT_UI2
            itemDefs(1).dwBlobSize = 0
            itemDefs(1).pBlob = IntPtr.Zero

            Dim pResult As IntPtr = IntPtr.Zero
            Dim pErrors As IntPtr = IntPtr.Zero

            ' AddItems fills pResult with a COM-allocated array of OPCITEMRESULT and pErrors with
            ' one HRESULT per item, and both are freed here with FreeCoTaskMem.
            m_IBHOPCItem.AddItems( _
                        2, _
                        itemDefs, _
                        pResult, _
                        pErrors)


            ItemRCs = New Integer(2) {}
            ' Copies the two returned codes; the third slot of ItemRCs stays 0 and is never read.
            Marshal.Copy(pErrors, ItemRCs, 0, 2)
            Marshal.FreeCoTaskMem(pErrors)

            Dim data As OPCITEMRESULT
            Dim pItem As IntPtr = pResult

            ' A code of 0 (S_OK) means the item was added and its result holds the server handle.
            ' On failure the result array is freed and the group is removed with force before the
            ' throw, so the group does not outlive the failed setup.
            If (ItemRCs(0) = 0) Then
                data = CType(Marshal.PtrToStructure(pItem, GetType(OPCITEMRESULT)), OPCITEMRESULT)
                iServerHandle1 = data.hServer
            Else
                Marshal.FreeCoTaskMem(pResult)
                m_IBHOPCServer.RemoveGroup(iServerGroup, -1)
                Dim ex As Exception = New Exception("Error adding Item")
                Throw ex
            End If

            If (ItemRCs(1) = 0) Then
                ' Results sit back to back in memory, so the second one starts one structure size
                ' past the first: with the array at address A and a structure size S, it is read
                ' at A+S.
                pItem = New IntPtr(pItem.ToInt64 + Marshal.SizeOf(GetType(OPCITEMRESULT)))
                data = CType(Marshal.PtrToStructure(pItem, GetType(OPCITEMRESULT)), OPCITEMRESULT)
                iServerHandle2 = data.hServer
            Else
                Marshal.FreeCoTaskMem(pResult)
                m_IBHOPCServer.RemoveGroup(iServerGroup, -1)
                Dim ex As Exception = New Exception("Error adding Item")
                Throw ex
            End If

            ' Both server handles have been copied into fields by this point, so the result array
            ' can be released.
            Marshal.FreeCoTaskMem(pResult)


            'get Interface for IOPCAsyncIO2 for reading and writing values
            m_AsyncIO2 = m_IBHOPCGroup
            ' Matches the inactive state the group was created with, so the first check of the box
            ' activates it.
            iActiveGroup = False

            'get Interface for provide callback from server
            m_ConnectionContainer = m_IBHOPCGroup
            ' Looks up the group's connection point for IOPCDataCallback. Advise then registers
            ' this form so read and write completions and data changes can be delivered, and
            ' stores the cookie for Unadvise.
            m_ConnectionContainer.FindConnectionPoint(GetType(OpcRcw.Da.IOPCDataCallback).GUID, m_ConnectionPoint)
            m_ConnectionPoint.Advise(Me, m_dwCookie)

            ' These are enabled only after setup has fully succeeded, which keeps the other
            ' handlers from running against interfaces that are still Nothing.
            StartALVOVIKOpc.Enabled = False
            ReadFromOpc.Enabled = True
            WriteOpc.Enabled = True
            ExitALVOVIKOpc.Enabled = True
            CheckBox_Active.Enabled = True
            TextBox_WriteValue.ReadOnly = False

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Queues an asynchronous read of the first item only. The value itself arrives later in
    ''' OnReadComplete, tagged with the transaction ID used here.
    ''' </summary>
    Private Sub ReadFromOpc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadFromOpc.Click

        Try

            Dim CancelID As Integer
            ' Two slots are allocated, but only index 0 is filled and the count passed to Read is
            ' 1.
            Dim itemServerHandles As Integer() = New Integer(1) {}
            itemServerHandles(0) = iServerHandle1 '

            Dim pResult As IntPtr = IntPtr.Zero
            Dim pItemErrors As IntPtr = IntPtr.Zero

            iTransaction += 1
            m_AsyncIO2.Read(1, itemServerHandles, iTransaction, CancelID, pItemErrors)

            Dim ItemErrors() As Integer
            ItemErrors = New Integer(1) {}
            ' pItemErrors holds one code per requested item and reports only whether the request
            ' was accepted; a non-zero code is thrown into the Catch and shown.
            System.Runtime.InteropServices.Marshal.Copy(pItemErrors, ItemErrors, 0, 1)
            Marshal.FreeCoTaskMem(pItemErrors)
            If ItemErrors(0) <> 0 Then
                Dim ex As Exception = New Exception("Read Error")
                Throw ex
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Queues an asynchronous write of the text box contents to the first item; the server's
    ''' outcome is shown later by OnWriteComplete.
    ''' </summary>
    Private Sub WriteOpc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteOpc.Click

        Try

            Dim CancelID As Integer
            Dim itemServerHandles As Integer() = New Integer(1) {}
            itemServerHandles(0) = iServerHandle1 '

            Dim values As Object() = New Object(1) {}
            ' The raw text is sent as a String value; this code does not convert it to a number.
            values(0) = TextBox_WriteValue.Text

            Dim pItemErrors As IntPtr = IntPtr.Zero

            iTransaction += 1
            m_AsyncIO2.Write(1, itemServerHandles, values, iTransaction, CancelID, pItemErrors)

            Dim ItemErrors() As Integer
            ItemErrors = New Integer(1) {}
            System.Runtime.InteropServices.Marshal.Copy(pItemErrors, ItemErrors, 0, 1)
            Marshal.FreeCoTaskMem(pItemErrors)
            If ItemErrors(0) <> 0 Then
                ' A write rejected immediately is marked in the result box before the exception is
                ' shown.
                TextBox_WriteResult.Text = "OPC_Quality_Bad"
                Dim ex As Exception = New Exception("Write Error")
                Throw ex
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Tears down in roughly the reverse order of Start: deactivate the group, remove the items,
    ''' unadvise, remove the group, release references, then reset the controls and buttons.
    ''' </summary>
    Private Sub ExitALVOVIKOpc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitALVOVIKOpc.Click

        Try
            ' Unchecking raises CheckedChanged only if the box was checked, and that handler then
            ' sets the group inactive through SetState before the items are removed.
            CheckBox_Active.Checked = False
            Dim ItemRCs() As Integer
            Dim itemServerHandles As Integer() = New Integer(2) {}
            itemServerHandles(0) = iServerHandle1 '
            itemServerHandles(1) = iServerHandle2 '


            'remove item
            Dim pErrors As IntPtr = IntPtr.Zero
            ' Removes both items by their server handles; pErrors again returns one code per
            ' handle and is freed right after the copy.
            m_IBHOPCItem.RemoveItems( _
                            2, _
                            itemServerHandles, _
                            pErrors)

            ItemRCs = New Integer(2) {}
            Marshal.Copy(pErrors, ItemRCs, 0, 2)
            Marshal.FreeCoTaskMem(pErrors)
            ' Only the first item's code is checked. A non-zero code unadvises and removes the
            ' group, then throws here, before the references are released.
            If ItemRCs(0) = 0 Then
                iServerHandle1 = 0
            Else
                m_ConnectionPoint.Unadvise(m_dwCookie)
                m_IBHOPCServer.RemoveGroup(iServerGroup, -1)
                Dim ex As Exception = New Exception("Error while deleting first Item")
                Throw ex
            End If

            'clean up
            'Point
            m_ConnectionPoint.Unadvise(m_dwCookie)
            ' Unadvise has to run while the connection point is still held. After it, no further
            ' callbacks are delivered through this registration and the reference can be released.
            If Marshal.IsComObject(m_ConnectionPoint) Then Marshal.ReleaseComObject(m_ConnectionPoint)
            m_ConnectionPoint = Nothing

            'Container
            m_ConnectionContainer = Nothing

            'remove group
            m_IBHOPCServer.RemoveGroup(iServerGroup, -1)

            'iOPCAsyncIO2
            m_AsyncIO2 = Nothing

            'IOPCItemMgt
            m_IBHOPCItem = Nothing

            'IOPCGroupStateMgt
            m_IBHOPCGroup = Nothing

            'IOPCServer
            If Marshal.IsComObject(m_IBHOPCServer) Then Marshal.ReleaseComObject(m_IBHOPCServer)
            m_IBHOPCServer = Nothing


            'set textbox to nothing
            TextBox_ReadVal.Text = ""
            TextBox_ReadQuality.Text = ""
            TextBox_TimeStamp.Text = ""
            TextBox_DataValue0.Text = ""
            TextBox_DataQuality0.Text = ""
            TextBox_TimeStamp0.Text = ""
            TextBox_DataValue1.Text = ""
            TextBox_DataQuality1.Text = ""
            TextBox_TimeStamp1.Text = ""
            TextBox_WriteResult.Text = ""
            TextBox_WriteValue.Text = "0"


            ' These run after the reset of TextBox_WriteValue, whose TextChanged handler enables
            ' WriteOpc, so the False set here is the final state.
            StartALVOVIKOpc.Enabled = True
            ReadFromOpc.Enabled = False
            WriteOpc.Enabled = False
            ExitALVOVIKOpc.Enabled = False
            CheckBox_Active.Enabled = False
            TextBox_WriteValue.ReadOnly = True
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles group activity through SetState, which takes every setting by pointer. Pinned
    ''' handles give the update rate, locale, active flag and client handle fixed addresses. The
    ''' zero pTimeBias and pDeadband pointers go in as null, which under OPC DA leaves those
    ''' settings unchanged.
    ''' </summary>
    Private Sub CheckBox_Active_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox_Active.CheckedChanged
        Dim iUpdateRate As Integer = 1000
        Dim HandleActive As GCHandle
        Dim HandleLocaleID As GCHandle
        Dim HandleUpdateRate As GCHandle
        Dim HandleGroup As GCHandle
        Dim iActive As Integer = 0
        Dim opcLocaleID As Integer = 1033
        Dim pTimeBias As IntPtr = System.IntPtr.Zero
        Dim pDeadband As IntPtr = System.IntPtr.Zero

        HandleUpdateRate = GCHandle.Alloc(iUpdateRate, GCHandleType.Pinned)
        HandleLocaleID = GCHandle.Alloc(opcLocaleID, GCHandleType.Pinned)
        HandleActive = GCHandle.Alloc(iActive, GCHandleType.Pinned) 'false
        HandleGroup = GCHandle.Alloc(iClientGrouphandle, GCHandleType.Pinned)

        Try

            'check for Agent active
            If Not iActiveGroup Then
                'Stahrt Agent
                iActiveGroup = True
                ' Assigning Target replaces the pinned box with a newly boxed 1, so
                ' AddrOfPinnedObject below points at the new value and not at the original zero.
                HandleActive.Target = 1
                Dim iRevisedUpdateRate2 As Integer
                ' The server writes the rate it actually applies into iRevisedUpdateRate2, which
                ' is not kept.
                m_IBHOPCGroup.SetState(HandleUpdateRate.AddrOfPinnedObject, _
                                       iRevisedUpdateRate2, _
                                       HandleActive.AddrOfPinnedObject, _
                                       pTimeBias, _
                                       pDeadband, _
                                       HandleLocaleID.AddrOfPinnedObject(), _
                                       HandleGroup.AddrOfPinnedObject)
            Else
                'Stop Agent
                iActiveGroup = False
                ' After the group is set inactive, the data boxes are cleared below so stale
                ' values are not left on screen.
                HandleActive.Target = 0
                Dim iRevisedUpdateRate2 As Integer
                m_IBHOPCGroup.SetState(HandleUpdateRate.AddrOfPinnedObject, _
                                         iRevisedUpdateRate2, _
                                         HandleActive.AddrOfPinnedObject, _
                                         pTimeBias, _
                                         pDeadband, _
                                         HandleLocaleID.AddrOfPinnedObject(), _
                                         HandleGroup.AddrOfPinnedObject)

                'set textbox to nothing
                TextBox_DataValue0.Text = ""
                TextBox_DataQuality0.Text = ""
                TextBox_TimeStamp0.Text = ""
                TextBox_DataValue1.Text = ""
                TextBox_DataQuality1.Text = ""
                TextBox_TimeStamp1.Text = ""

            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            ' Runs on both success and failure; the IsAllocated check guards each Free call.
            If HandleActive.IsAllocated Then HandleActive.Free()
            If HandleLocaleID.IsAllocated Then HandleLocaleID.Free()
            If HandleUpdateRate.IsAllocated Then HandleUpdateRate.Free()
            If HandleGroup.IsAllocated Then HandleGroup.Free()

        End Try

    End Sub

    ''' <summary>
    ''' Left empty; no code in this class ever cancels a request.
    ''' </summary>
    Public Sub OnCancelComplete(ByVal dwTransid As Integer, ByVal hGroup As Integer) Implements IOPCDataCallback.OnCancelComplete

    End Sub

    ''' <summary>
    ''' Maps a quality word to a name by exact match only, so any value not listed, such as 193,
    ''' falls to UNKNOWN ERROR. The Short values from the callbacks widen to Integer when passed in.
    ''' </summary>
    Private Function GetOPCQualityText(ByVal qnr As Integer) As String
        Dim strQuality As String = ""

        Select Case qnr
            Case 0
                strQuality = "BAD"
            Case 64
                strQuality = "UNCERTAIN"
            Case 192
                strQuality = "GOOD"
            Case 8
                strQuality = "NOT_CONNECTED"
            Case 12
                strQuality = "DEVICE_FAILURE"
            Case 16
                strQuality = "SENSOR_FAILURE"
            Case 20
                strQuality = "LAST_KNOWN"
            Case 24
                strQuality = "COMM_FAILURE"
            Case 28
                strQuality = "OUT_OF_SERVICE"
            Case 68
                strQuality = "LAST_USABLE"
            Case 80
                strQuality = "SENSOR_CAL"
            Case 84
                strQuality = "EGU_EXCEEDED"
            Case 88
                strQuality = "SUB_NORMAL"
            Case 216
                strQuality = "LOCAL_OVERRIDE"
            Case Else
                strQuality = "UNKNOWN ERROR"
        End Select

        GetOPCQualityText = strQuality
    End Function

    ''' <summary>
    ''' Builds the 64-bit file time from its two signed 32-bit halves, masking the low half so a
    ''' negative Integer is read as unsigned. High 1 and low -1 give (1 &lt;&lt; 32) + 4294967295 =
    ''' 8589934591, where sign extension would give only 4294967295. FromFileTimeUtc then reads the
    ''' result as a UTC file time.
    ''' </summary>
    Public Function OPCTimeToDateTime(ByVal ft As FILETIME) As DateTime
        Dim lHighTDateTime As Long = ft.dwHighDateTime
        Dim llDateTime As Long = (lHighTDateTime << 32) + (CLng(ft.dwLowDateTime) And &HFFFFFFFFL)
        Return DateTime.FromFileTimeUtc(llDateTime)
    End Function

    ''' <summary>
    ''' Receives value updates for an active group. Entries can arrive in either order, and there
    ''' may be only one, so each entry's client handle picks the display row: handle 1 goes to the
    ''' ...0 boxes and any other handle goes to the ...1 boxes. For example, a lone update for item
    ''' 2 arrives with dwCount 1 and phClientItems(0) = 2, and it fills the ...1 boxes.
    ''' </summary>
    Public Sub OnDataChange(ByVal dwTransid As Integer, ByVal hGroup As Integer, ByVal hrMasterquality As Integer, ByVal hrMastererror As Integer, ByVal dwCount As Integer, ByVal phClientItems() As Integer, ByVal pvValues() As Object, ByVal pwQualities() As Short, ByVal pftTimeStamps() As FILETIME, ByVal pErrors() As Integer) Implements IOPCDataCallback.OnDataChange
        Try
            ' The server calls from its own threads; the controls are set on the form's thread.
            If InvokeRequired Then
                ' Re-posts the same call to the form's thread and returns. On that second pass
                ' InvokeRequired is False, so the handling below runs.
                BeginInvoke(New Action(Sub() OnDataChange(dwTransid, hGroup, hrMasterquality, hrMastererror, dwCount, phClientItems, pvValues, pwQualities, pftTimeStamps, pErrors)))
                Return
            End If

            If dwCount >= 1 Then
                If pErrors(0) = 0 Then
                    Dim opcTime As DateTime = OPCTimeToDateTime(pftTimeStamps(0))
                    If phClientItems(0) = 1 Then
                        ' The cross-thread check is off only around the control assignments,
                        ' which run on the form's thread (see above).
                        CheckForIllegalCrossThreadCalls = False
                        TextBox_DataValue0.Text = Convert.ToString(pvValues(0))
                        TextBox_DataQuality0.Text = GetOPCQualityText(pwQualities(0))
                        TextBox_TimeStamp0.Text = Convert.ToString(opcTime)
                        CheckForIllegalCrossThreadCalls = True
                    Else
                        CheckForIllegalCrossThreadCalls = False
                        TextBox_DataValue1.Text = Convert.ToString(pvValues(0))
                        TextBox_DataQuality1.Text = GetOPCQualityText(pwQualities(0))
                        TextBox_TimeStamp1.Text = Convert.ToString(opcTime)
                        CheckForIllegalCrossThreadCalls = True
                    End If
                Else
                    MsgBox("Read Error", MsgBoxStyle.Critical, "Error AsyncReadComplete()")
                End If
            End If

            ' The second entry is mapped the other way round: handle 2 goes to the ...1 boxes and
            ' any other handle to the ...0 boxes. Entries after the second are not looked at.
            If dwCount >= 2 Then
                If pErrors(1) = 0 Then
                    Dim opcTime As DateTime = OPCTimeToDateTime(pftTimeStamps(1))
                    If phClientItems(1) = 2 Then
                        CheckForIllegalCrossThreadCalls = False
                        TextBox_DataValue1.Text = Convert.ToString(pvValues(1))
                        TextBox_DataQuality1.Text = GetOPCQualityText(pwQualities(1))
                        TextBox_TimeStamp1.Text = Convert.ToString(opcTime)
                        CheckForIllegalCrossThreadCalls = True
                    Else
                        CheckForIllegalCrossThreadCalls = False
                        TextBox_DataValue0.Text = Convert.ToString(pvValues(1))
                        TextBox_DataQuality0.Text = GetOPCQualityText(pwQualities(1))
                        TextBox_TimeStamp0.Text = Convert.ToString(opcTime)
                        CheckForIllegalCrossThreadCalls = True
                    End If
                Else
                    MsgBox("Read Error", MsgBoxStyle.Critical, "Error AsyncReadComplete()")
                End If
            End If


        Catch mye As Exception
            MsgBox(mye.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Completes a Read started in ReadFromOpc_Click. Only the first entry is used, matching the
    ''' single item requested there, and dwCount is not checked.
    ''' </summary>
    Public Sub OnReadComplete(ByVal dwTransid As Integer, ByVal hGroup As Integer, ByVal hrMasterquality As Integer, ByVal hrMastererror As Integer, ByVal dwCount As Integer, ByVal phClientItems() As Integer, ByVal pvValues() As Object, ByVal pwQualities() As Short, ByVal pftTimeStamps() As FILETIME, ByVal pErrors() As Integer) Implements IOPCDataCallback.OnReadComplete

        Try
            If InvokeRequired Then
                BeginInvoke(New Action(Sub() OnReadComplete(dwTransid, hGroup, hrMasterquality, hrMastererror, dwCount, phClientItems, pvValues, pwQualities, pftTimeStamps, pErrors)))
                Return
            End If

            If pErrors(0) = 0 Then
                CheckForIllegalCrossThreadCalls = False
                ' CType converts the returned VARIANT value to a String using the VB conversion
                ' rules.
                TextBox_ReadVal.Text = CType(pvValues(0), String)
                TextBox_ReadQuality.Text = GetOPCQualityText(pwQualities(0))
                Dim opcTime As DateTime = OPCTimeToDateTime(pftTimeStamps(0))
                TextBox_TimeStamp.Text = Convert.ToString(opcTime)
                CheckForIllegalCrossThreadCalls = True
            Else
                MsgBox("Read Error", MsgBoxStyle.Critical, "Error AsyncReadComplete()")
            End If

        Catch mye As Exception
            MsgBox(mye.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Completes a Write, and only a single-item result is shown. GetErrorString turns the item's
    ''' HRESULT, including 0 for success, into text from the server in the iLocale_ID locale.
    ''' </summary>
    Public Sub OnWriteComplete(ByVal dwTransid As Integer, ByVal hGroup As Integer, ByVal hrMastererr As Integer, ByVal dwCount As Integer, ByVal pClienthandles() As Integer, ByVal pErrors() As Integer) Implements IOPCDataCallback.OnWriteComplete

        Try
            If InvokeRequired Then
                BeginInvoke(New Action(Sub() OnWriteComplete(dwTransid, hGroup, hrMastererr, dwCount, pClienthandles, pErrors)))
                Return
            End If
            Dim errorstring As String = ""
            If dwCount = 1 Then
                CheckForIllegalCrossThreadCalls = False
                m_IBHOPCServer.GetErrorString(pErrors(0), iLocale_ID, errorstring)
                TextBox_WriteResult.Text = errorstring
                CheckForIllegalCrossThreadCalls = True
            End If
        Catch mye As Exception
            MsgBox(mye.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Any edit re-enables Write and clears the previous outcome. The assignments of "0" at load
    ''' and in Exit run this handler too.
    ''' </summary>
    Private Sub TextBox_WriteValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_WriteValue.TextChanged
        WriteOpc.Enabled = True
        TextBox_WriteResult.Text = ""
    End Sub

    ''' <summary>
    ''' The check box stays disabled until Start has created the group that its handler calls.
    ''' </summary>
    Private Sub IBHOPCSample_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox_WriteValue.Text = "0"
        CheckBox_Active.Enabled = False
    End Sub

End Class
