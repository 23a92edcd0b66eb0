Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json

Public Class frmBackup
    ''' <summary>
    ''' Full path of the XML file written by the most recent backup run. It is set before the file
    ''' is created, and the "export current" menu item uses it as the source file without showing a
    ''' file dialog.
    ''' </summary>
    Private sLastOutputFN As String = String.Empty
    ''' <summary>
    ''' Users collected from the statuses and messages processed so far, merged from each page's
    ''' temporary list. The footer writes every entry with a downloaded avatar. The list is never
    ''' cleared, so it persists across backup runs for as long as this form instance lives.
    ''' </summary>
    Private lstAllUsers As New ArrayList
    ''' <summary>
    ''' True while the background worker is running a backup. FormClosing reads it to refuse closing
    ''' the window mid-backup.
    ''' </summary>
    Private bIsWorking As Boolean = False
    Private Sub frmBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Me.doInitializeForm()
    End Sub

    Private Sub frmBackup_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Call doSYS_DrawWndBG(Me, e)
    End Sub

    ''' <summary>
    ''' Closing is cancelled while a backup runs. Otherwise the main form is shown again and this
    ''' form is disposed, so the next visit builds a fresh instance with an empty user list.
    ''' </summary>
    Private Sub frmBackup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If bIsWorking Then
            MsgBox("备份进行中，请等待备份结束后再关闭本窗口！", MsgBoxStyle.Exclamation, "提示")
            e.Cancel = True
            Exit Sub
        Else
            frmMain.Show()
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The whole backup runs in bw_Worker_DoWork on a worker thread. The button and option panels
    ''' are disabled from inside that handler, not here.
    ''' </summary>
    Private Sub btnDoWork_Click(sender As Object, e As EventArgs) Handles btnDoWork.Click
        bw_Worker.RunWorkerAsync()
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        ' Pops up the export-format menu at the current mouse position, not at the button.
        mnuExport.Show(System.Windows.Forms.Cursor.Position)
        mnuExport.Visible = True
    End Sub

    Private Sub lblAPI_Click(sender As Object, e As EventArgs) Handles lblAPI.Click
        Call doSYS_ShowAPIInfo(lblAPI)
    End Sub

    Private Sub mnuExport_ExportCurrent_Click(sender As Object, e As EventArgs) Handles mnuExport_ExportCurrent.Click
        ' A backup must have run in this form instance before "export current" can work, because
        ' the source file name comes from sLastOutputFN.
        If String.IsNullOrEmpty(sLastOutputFN) Then
            MsgBox("您尚未进行备份操作，请在完成一次备份后使用本功能。", MsgBoxStyle.Information, "提示")
            Exit Sub
        Else
            Call Me.doExportData(False)
        End If
    End Sub

    ''' <summary>
    ''' Always asks the user to pick a saved backup XML file, regardless of whether a backup ran in
    ''' this session.
    ''' </summary>
    Private Sub mnuExport_ExportSaved_Click(sender As Object, e As EventArgs) Handles mnuExport_ExportSaved.Click
        Call Me.doExportData(True)
    End Sub

    ''' <summary>
    ''' Runs when this option is checked or unchecked. It resets the range to "all" and rebuilds the
    ''' page spinners from the current user's status count at 20 per page. For example, 45 statuses
    ''' gives pages 1 to 3, with "to" preset to 3 and "from" to 1. With zero statuses both spinners
    ''' are pinned to 0.
    ''' </summary>
    Private Sub optDataType_Status_CheckedChanged(sender As Object, e As EventArgs) Handles optDataType_Status.CheckedChanged
        optRange_All.Checked = True
        optRange_Page.Checked = False


        If iCU_Status > 0 Then
            With txtRange_To
                .Minimum = 1
                .Maximum = doCalculateLastPage(iCU_Status, 20)
                .Value = .Maximum
            End With
            With txtRange_From
                .Minimum = 1
                .Maximum = txtRange_To.Maximum
                .Value = 1
            End With
        Else
            With txtRange_From
                .Minimum = 0
                .Maximum = 0
                .Value = 0
            End With
            With txtRange_To
                .Minimum = 0
                .Maximum = 0
                .Value = 0
            End With
        End If
    End Sub

    ''' <summary>
    ''' Private message boxes have no known total count, so page ranges are not offered. Checking
    ''' this option forces "all" and disables the page option. Unchecking it re-enables and selects
    ''' the page option.
    ''' </summary>
    Private Sub optDataType_PM_Inbox_CheckedChanged(sender As Object, e As EventArgs) Handles optDataType_PM_Inbox.CheckedChanged
        optRange_Page.Checked = Not optDataType_PM_Inbox.Checked
        optRange_Page.Enabled = Not optDataType_PM_Inbox.Checked
        optRange_All.Checked = optDataType_PM_Inbox.Checked
    End Sub

    ''' <summary>
    ''' Same rule as the inbox option: the outbox can only be backed up in full.
    ''' </summary>
    Private Sub optDataType_PM_Outbox_CheckedChanged(sender As Object, e As EventArgs) Handles optDataType_PM_Outbox.CheckedChanged
        optRange_Page.Checked = Not optDataType_PM_Outbox.Checked
        optRange_Page.Enabled = Not optDataType_PM_Outbox.Checked
        optRange_All.Checked = optDataType_PM_Outbox.Checked
    End Sub

    ''' <summary>
    ''' Same page-range setup as the status option, driven by the favourites count. The page size
    ''' comes from doCalculateLastPage's default divisor of 20.
    ''' </summary>
    Private Sub optDataType_Fav_CheckedChanged(sender As Object, e As EventArgs) Handles optDataType_Fav.CheckedChanged
        optRange_All.Checked = True
        optRange_Page.Checked = False

        If iCU_Fav > 0 Then
            With txtRange_To
                .Minimum = 1
                .Maximum = doCalculateLastPage(iCU_Fav)
                .Value = .Maximum
            End With
            With txtRange_From
                .Minimum = 1
                .Maximum = txtRange_To.Maximum
                .Value = 1
            End With
        Else
            With txtRange_From
                .Minimum = 0
                .Maximum = 0
                .Value = 0
            End With
            With txtRange_To
                .Minimum = 0
                .Maximum = 0
                .Value = 0
            End With
        End If
    End Sub

    ''' <summary>
    ''' The page spinners are editable only while the page-range option is selected.
    ''' </summary>
    Private Sub optRange_Page_CheckedChanged(sender As Object, e As EventArgs) Handles optRange_Page.CheckedChanged
        txtRange_From.Enabled = optRange_Page.Checked
        txtRange_To.Enabled = optRange_Page.Checked
    End Sub

    ''' <summary>
    ''' Keeps the range ordered: raising "from" above "to" drags "to" up with it.
    ''' </summary>
    Private Sub txtRange_From_ValueChanged(sender As Object, e As EventArgs) Handles txtRange_From.ValueChanged
        If txtRange_From.Value > txtRange_To.Value Then
            txtRange_To.Value = txtRange_From.Value
        End If
    End Sub

    ''' <summary>
    ''' Lowering "to" below "from" snaps it back to "from", so the range never goes backwards.
    ''' </summary>
    Private Sub txtRange_To_ValueChanged(sender As Object, e As EventArgs) Handles txtRange_To.ValueChanged
        If txtRange_To.Value < txtRange_From.Value Then
            txtRange_To.Value = txtRange_From.Value
        End If
    End Sub

    ''' <summary>
    ''' The "100 per page" split only applies to HTML export, so the checkbox is disabled for the
    ''' other formats.
    ''' </summary>
    Private Sub optExport_HTML_CheckedChanged(sender As Object, e As EventArgs) Handles optExport_HTML.CheckedChanged
        chkExport_HTML_100perPage.Enabled = optExport_HTML.Checked
    End Sub

#Region "One time procedures"
    ''' <summary>
    ''' Sets the initial form state. Checking the option buttons here also fires their
    ''' CheckedChanged handlers, so the range spinners and the enabled state of the page option are
    ''' configured as a side effect.
    ''' </summary>
    Private Sub doInitializeForm()
        Me.Text = doSYS_GenerateWndTitle("数据备份")
        Me.MaximizeBox = False
        Me.Icon = My.Resources.ico32

        Me.optDataType_Status.Checked = True
        ' Page is checked first and then All. The second assignment wins within the radio group,
        ' and the page option's handler leaves the spinners disabled.
        Me.optRange_Page.Checked = True
        Me.optRange_All.Checked = True
        Me.optExport_HTML.Checked = True
        Me.chkExport_HTML_100perPage.Checked = True

        Me.optSettings_ExportIRTOriginal.Checked = True
        Me.optSettings_ExportRepostOriginal.Checked = True
        Me.optSettings_DoNotExportInvalid.Checked = True

        Me.btnDoWork.Text = "开始备份"
        Me.btnExport.Text = "导出数据"
        Me.lblStatus_spring.Spring = True
        Me.lblStatus_spring.Text = ""
        Me.lblAPI.Text = doSYS_GenerateAPIInfo()

        ' Makes controls transparent over the custom-painted background, then clears the status
        ' bar colour so it does not paint over it either.
        doSYS_MakeAllControls_Transparent(Me)
        With Me.objStatusBar
            .SizingGrip = False
            .AutoSize = False
            .BackColor = Color.Empty
        End With

        Call doUpdateStatus("就绪")
    End Sub
#End Region

    ''' <summary>
    ''' Writes a status line to the one-line label and to the timestamped log list. When called from
    ''' the worker thread, it re-invokes itself on the UI thread through the odl_UpdateStatus
    ''' delegate, because WinForms controls may only be touched by the thread that created them.
    ''' </summary>
    Private Sub doUpdateStatus(ByVal s As String)
        If Me.lblOneLineStatus.InvokeRequired Then
            Dim odl As New odl_UpdateStatus(AddressOf Me.doUpdateStatus)
            Me.Invoke(odl, New Object() {s})
        Else
            Me.lblOneLineStatus.Text = s
            Me.lstStatus.Items.Add("[" & Now.ToString & "] " & s)
            ' Selecting the last item scrolls the log so the newest line stays visible.
            Me.lstStatus.SelectedIndex = Me.lstStatus.Items.Count - 1

            ' Refreshes the API info label on every status update, so its text follows progress
            ' during long runs.
            Me.lblAPI.Text = doSYS_GenerateAPIInfo()
        End If
    End Sub

    ''' <summary>
    ''' Delegate types used only to marshal doUpdateStatus and doSwitchControlEnabled onto the UI
    ''' thread with Invoke.
    ''' </summary>
    Public Delegate Sub odl_UpdateStatus(ByVal s As String)
    Delegate Sub odl_SwitchControlEnabled(ByVal c As Control)

    ''' <summary>
    ''' Number of pages needed to hold i items at iDivisor per page, i.e. a ceiling division. For
    ''' example, i = 45 and iDivisor = 20 gives 2.25, which has a fractional part, so the result is
    ''' Int(2.25) + 1 = 3. For i = 40 the quotient 2 is exact and returned as is. When i = 0 the
    ''' result is 0.
    ''' </summary>
    Private Function doCalculateLastPage(i As Integer, Optional iDivisor As Integer = 20) As Integer
        If i / iDivisor - Int(i / iDivisor) = 0 Then
            Return i / iDivisor
        Else
            Return Int(i / iDivisor) + 1
        End If
    End Function

    ''' <summary>
    ''' Flips a control's Enabled state rather than setting it, marshalling to the UI thread if
    ''' needed. Callers must pair the calls: DoWork flips once to disable and RunWorkerCompleted
    ''' flips again to re-enable.
    ''' </summary>
    Private Sub doSwitchControlEnabled(c As Control)
        If c.InvokeRequired Then
            Dim odl As New odl_SwitchControlEnabled(AddressOf Me.doSwitchControlEnabled)
            Me.Invoke(odl, New Object() {c})
        Else
            c.Enabled = Not c.Enabled
        End If
    End Sub

#Region "BACKUP"
    ''' <summary>
    ''' Runs the backup on the worker thread. It picks the data type and range from the form
    ''' options, creates the output file, and fetches pages of 60 items from the API. It writes each
    ''' page as XML through the doProcessData_ methods: header on the first processed page, items
    ''' appended, and a footer with user data at the end.
    ''' </summary>
    Private Sub bw_Worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bw_Worker.DoWork
        ' These toggles disable the controls. RunWorkerCompleted toggles the same six controls
        ' back, and it also fires after the early Exit Sub paths below, so the pairing holds.
        Call doSwitchControlEnabled(btnDoWork)
        Call doSwitchControlEnabled(btnExport)
        Call doSwitchControlEnabled(objPanel1)
        Call doSwitchControlEnabled(objPanel2)
        Call doSwitchControlEnabled(objPanel3)
        Call doSwitchControlEnabled(objPanel4)
        bIsWorking = True

        Dim sOutputFN As String = String.Empty
        Dim eBackupType As enumBackupType

        Dim s As String = String.Empty
        Dim iTotal As Integer, iStartPage As Integer, iEndPage As Integer

        '确定备份类型
        Dim objValue As Object = Nothing
        ' Each data-type option sets the log label, the file-name fragment and the enum value.
        ' Only one radio button is expected to be checked.
        If optDataType_Status.Checked Then
            s = "已发消息"
            sOutputFN = "status"
            eBackupType = enumBackupType.Status
        End If
        If optDataType_PM_Inbox.Checked Then
            s = "私信收件箱"
            sOutputFN = "pminbox"
            eBackupType = enumBackupType.PMInbox
        End If
        If optDataType_PM_Outbox.Checked Then
            s = "私信发件箱"
            sOutputFN = "pmoutbox"
            eBackupType = enumBackupType.PMOutbox
        End If
        If optDataType_Fav.Checked Then
            s = "收藏的消息"
            sOutputFN = "fav"
            eBackupType = enumBackupType.Fav
        End If

        ' Status and favourite backups with a known count of zero stop here. Private message
        ' counts are not known, so they always proceed.
        If (eBackupType = enumBackupType.Status And iCU_Status = 0) Or (eBackupType = enumBackupType.Fav And iCU_Fav = 0) Then
            Call doUpdateStatus("没有可以备份的数据")
            Exit Sub
        End If

        Call doUpdateStatus("备份内容：" & s)
        s = String.Empty
        ' The file-name fragment grows step by step: type, then "_", then either "all" or
        ' "p<from>-<to>". A status backup of pages 5 to 7 yields "status_p5-7".
        sOutputFN = sOutputFN & "_"

        '备份范围
        Dim p As Integer

        ' "All" mode walks big pages of 60 items starting at 1. For statuses and favourites, the
        ' count decides the last big page: 130 statuses gives doCalculateLastPage(130, 60) = 3.
        ' Private messages use Integer.MaxValue, so their loop only ends when the API reports -5
        ' or an error.
        If optRange_All.Checked Then
            Select Case eBackupType
                Case enumBackupType.Status
                    iTotal = iCU_Status
                Case enumBackupType.Fav
                    iTotal = iCU_Fav
                Case Else
                    iTotal = Integer.MaxValue
            End Select
            iStartPage = 1
            iEndPage = doCalculateLastPage(iTotal, 60)
            ' iTotal is not used again in "all" mode. The page-range branch is the one that counts
            ' down the remaining items.
            iTotal = -1
            s = "全部数据"
            sOutputFN = sOutputFN & "all"
        Else
            ' Range mode works in small pages of 20 items, matching the spinners. iTotal becomes
            ' the number of items still to write, e.g. pages 5 to 7 give (7 - 5 + 1) * 20 = 60.
            iStartPage = txtRange_From.Value
            iEndPage = txtRange_To.Value
            iTotal = (iEndPage - iStartPage + 1) * 20
            s = "页码范围：第 " & iStartPage & " 页至第 " & iEndPage & " 页"
            sOutputFN = sOutputFN & "p" & iStartPage & "-" & iEndPage
        End If

        Call doUpdateStatus("备份范围：" & s)
        s = String.Empty

        Call doUpdateStatus("其它设定：" & IIf(optSettings_DownloadIRTOriginal.Checked, "", "不") & "下载回复他人消息的源消息")
        Call doUpdateStatus("其它设定：" & IIf(optSettings_DownloadRepostOriginal.Checked, "", "不") & "下载转发他人消息的源消息")

        '设置输出文件
        sOutputFN = sSYS_AppPath & "fanhe_" & sCU_UID & "_" & Now.ToString("yyyyMMddHHmmss") & "_" & sOutputFN & ".xml"
        ' The final name is the app path, a fixed prefix, the user id, a yyyyMMddHHmmss timestamp
        ' and the type/range fragment, with an .xml extension. It is remembered before the file
        ' exists, so "export current" points at it even if the probe write below fails.
        sLastOutputFN = sOutputFN

        Try
            ' Writing an empty file is a writability probe. doProcessData_MakeHeader later
            ' overwrites this file, and every later write appends to it.
            IO.File.WriteAllText(sOutputFN, "")
        Catch
            MsgBox("写数据失败，无法进行备份，请检查程序所在文件夹的权限。", MsgBoxStyle.Exclamation, "错误")
            Exit Sub
        End Try

        If Not optRange_All.Checked Then
            Call doUpdateStatus("总数据量：约 " & iTotal & " 条")
        End If
        Call doUpdateStatus("启动备份...")

        '迭代-全部数据
        If optRange_All.Checked Then
            ' p is the big-page number passed straight to the API with a page size of 60. No
            ' slicing is needed here, because every item on every big page belongs to the backup.
            For p = 1 To iEndPage
                '对于“全部数据”来说，只需要取得全部大页的数据即可
                Call doUpdateStatus("正在备份第" & p & "大页...")
' Retry target: the empty-response and quota-wait paths jump back here to request the same page p
' again without advancing the loop.
l_API_ReConnect:
                Select Case eBackupType
                    Case enumBackupType.Status
                        objValue = doAPI_LoadStatus(sCU_UID, 60, p, "")
                    Case enumBackupType.Fav
                        objValue = doAPI_LoadFavorites(sCU_UID, 60, p)
                    Case enumBackupType.PMInbox
                        objValue = doAPI_LoadPM(True, 60, p)
                    Case enumBackupType.PMOutbox
                        objValue = doAPI_LoadPM(False, 60, p)
                End Select

                ' The API helpers return either an objData with the item list or an objReturn
                ' carrying an error code. Anything that is not objData is treated as objReturn
                ' below.
                If TypeOf objValue Is objData Then
                    '处理数据
                    Select Case eBackupType
                        Case enumBackupType.Status, enumBackupType.Fav
                            ' The header, which creates the root and list elements, is written
                            ' only when processing page 1, before that page's items are appended.
                            If p = 1 Then doProcessData_MakeHeader(sOutputFN, "statuses", eBackupType)
                            doProcessData_Status(objValue, sOutputFN, optSettings_DownloadIRTOriginal.Checked, optSettings_DownloadRepostOriginal.Checked)
                        Case enumBackupType.PMInbox, enumBackupType.PMOutbox
                            If p = 1 Then doProcessData_MakeHeader(sOutputFN, "dms", eBackupType)
                            doProcessData_PM(objValue, sOutputFN, eBackupType)
                        Case Else 'N/A
                    End Select
                Else
                    Dim objRequest As objReturn = objValue
                    Dim sErrMsg As String = String.Empty
                    ' Error codes: -5 ends the loop quietly; 0 with empty text retries the page; 0
                    ' with text, -1 and -2 build a message and stop. -3 waits until dOA_APIReset
                    ' and retries. Any other code leaves sErrMsg empty, so the loop moves on to
                    ' the next page.
                    Select Case objRequest.iCode
                        Case -5
                            Exit For
                        Case 0
                            If String.IsNullOrEmpty(objRequest.sText) Then
                                Call doUpdateStatus("服务器返回为空，正在重试...")
                                GoTo l_API_ReConnect
                            Else
                                sErrMsg = "API出错：" & objRequest.sText
                            End If
                        Case -1
                            sErrMsg = "连接超时，已达到最大超时重试次数（" & iSYS_MaxRetry & "次）"
                        Case -2
                            sErrMsg = "发生内部错误：" & objRequest.sText
                        Case -3
                            'Remaining API limit to 0 due to a recently invalided restriction.
                            'We response to users by telling them we're pausing due to low API allowance

                            Call doUpdateStatus("API额度已用尽，等待额度恢复中...")
                            Call doUpdateStatus("恢复时间：" & dOA_APIReset.ToString)
                            ' Polls once per second until the reset time stored in dOA_APIReset is
                            ' reached, then requests the same page again.
                            Do While DateDiff(DateInterval.Second, Now, dOA_APIReset) > 0
                                Threading.Thread.Sleep(1000)
                            Loop
                            GoTo l_API_ReConnect
                    End Select

                    ' A non-empty message means the backup stops at this page. The footer below is
                    ' still appended, so the items written so far end up inside a closed document.
                    If Not String.IsNullOrEmpty(sErrMsg) Then
                        MsgBox(sErrMsg & vbNewLine & "请稍后再次尝试备份，如仍有问题，请联系程序作者。", MsgBoxStyle.Exclamation, "错误")
                        Exit For
                    End If
                End If

            Next
        Else '分段取得数据
            '计算起始/结束页
            Dim iStartPage_Big As Integer
            Dim iEndPage_Big As Integer
            Dim iStartIndex As Integer
            Dim iDataToProcess As Integer

            ' Converts the 20-item page range into 60-item API pages, three small pages per big
            ' one. For small pages 5 to 7: start = Int(4 * 20 / 60 + 1) = Int(2.33) = 2, and end =
            ' Int((7 * 20 - 1) / 60 + 1) = Int(3.32) = 3. Big pages 2 and 3 therefore hold items
            ' 80 to 139.
            iStartPage_Big = Int((iStartPage - 1) * 20 / 60 + 1)
            iEndPage_Big = Int((iEndPage * 20 - 1) / 60 + 1)

            For p = iStartPage_Big To iEndPage_Big
                '计算需要处理的数据
                Call doUpdateStatus("正在备份第" & p & "个大页...")
l_API_ReConnect2:
                Select Case eBackupType
                    Case enumBackupType.Status
                        objValue = doAPI_LoadStatus(sCU_UID, 60, p, "")
                    Case enumBackupType.Fav
                        objValue = doAPI_LoadFavorites(sCU_UID, 60, p)
                    Case enumBackupType.PMInbox
                        objValue = doAPI_LoadPM(True, 60, p)
                    Case enumBackupType.PMOutbox
                        objValue = doAPI_LoadPM(False, 60, p)
                End Select

                ' Only the first big page may start partway through. The remainder of the small
                ' start page divided by 3 gives its slot: remainder 1 means offset 0, remainder 2
                ' means offset 20, and remainder 0 means offset 40. Page 5 has remainder 2, so it
                ' starts at item 20 of big page 2, which is overall item 80.
                If p = iStartPage_Big Then
                    Dim iRD As Integer
                    Math.DivRem(iStartPage, 3, iRD)
                    Select Case iRD
                        Case 1
                            iStartIndex = 0
                        Case 2
                            iStartIndex = 20
                        Case Else
                            iStartIndex = 40
                    End Select
                Else
                    ' Every later big page is read from its first item.
                    iStartIndex = 0
                End If

                ' Items taken from this big page are capped by what remains of the range and by
                ' the slots left after the offset. In the 5-to-7 example, the first page takes
                ' min(60, 40) = 40, leaving 20, and the second page takes min(20, 60) = 20.
                iDataToProcess = IIf(iTotal < 60 - iStartIndex, iTotal, 60 - iStartIndex)

                If TypeOf objValue Is objData Then
                    '处理数据
                    Select Case eBackupType
                        Case enumBackupType.Status, enumBackupType.Fav
                            ' In range mode the header goes with the first big page fetched, which
                            ' is usually not page 1.
                            If p = iStartPage_Big Then doProcessData_MakeHeader(sOutputFN, "statuses", eBackupType)
                            doProcessData_Status(objValue, sOutputFN, optSettings_DownloadIRTOriginal.Checked, optSettings_DownloadRepostOriginal.Checked, iStartIndex, iDataToProcess)
                        Case enumBackupType.PMInbox, enumBackupType.PMOutbox
                            If p = iStartPage_Big Then doProcessData_MakeHeader(sOutputFN, "dms", eBackupType)
                            doProcessData_PM(objValue, sOutputFN, eBackupType, iStartIndex, iDataToProcess)
                    End Select
                    ' iTotal is decreased only after data was processed. The GoTo skips the error
                    ' handling and continues with the next big page.
                    iTotal = iTotal - iDataToProcess
                    GoTo l_NextPage2
                Else
                    Dim objRequest As objReturn = objValue
                    Dim sErrMsg As String = String.Empty
                    ' Same error handling as in "all" mode, with retries jumping back to
                    ' l_API_ReConnect2.
                    Select Case objRequest.iCode
                        Case -5
                            Exit For
                        Case 0
                            If String.IsNullOrEmpty(objRequest.sText) Then
                                Call doUpdateStatus("服务器返回为空，正在重试...")
                                GoTo l_API_ReConnect2
                            Else
                                sErrMsg = "API出错：" & objRequest.sText
                            End If
                        Case -1
                            sErrMsg = "连接超时，已达到最大超时重试次数（" & iSYS_MaxRetry & "次）"
                        Case -2
                            sErrMsg = "发生内部错误：" & objRequest.sText
                        Case -3
                            'Remaining API limit to 0 due to a recently invalided restriction.
                            'We response to users by telling them we're pausing due to low API allowance

                            Call doUpdateStatus("API额度已用尽，等待额度恢复中...")
                            Call doUpdateStatus("恢复时间：" & dOA_APIReset.ToString)
                            Do While DateDiff(DateInterval.Second, Now, dOA_APIReset) > 0
                                Threading.Thread.Sleep(1000)
                            Loop
                            GoTo l_API_ReConnect2
                    End Select

                    If Not String.IsNullOrEmpty(sErrMsg) Then
                        MsgBox(sErrMsg & vbNewLine & "请稍后再次尝试备份，如仍有问题，请联系程序作者。", MsgBoxStyle.Exclamation, "错误")
                        Exit For
                    End If
                End If

l_NextPage2:
            Next
        End If
        ' Closes the list element and appends the collected users and the current user's profile.
        ' This runs on every path that reaches here, including after an error ended a loop.
        Select Case eBackupType
            Case enumBackupType.Status, enumBackupType.Fav
                doProcessData_MakeFooter(sOutputFN, "statuses")
            Case enumBackupType.PMInbox, enumBackupType.PMOutbox
                doProcessData_MakeFooter(sOutputFN, "dms")
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Runs back on the UI thread after DoWork ends. An exception thrown in DoWork arrives as
    ''' e.Error and is reported here. The control toggles restore the state changed at the start of
    ''' DoWork.
    ''' </summary>
    Private Sub bw_Worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw_Worker.RunWorkerCompleted
        Call doUpdateStatus(IIf(e.Error Is Nothing, "操作完成", "操作失败"))
        If e.Error IsNot Nothing Then MsgBox("备份失败：" & e.Error.Message, MsgBoxStyle.Exclamation, "错误")
        Call doSwitchControlEnabled(btnDoWork)
        Call doSwitchControlEnabled(btnExport)
        Call doSwitchControlEnabled(objPanel1)
        Call doSwitchControlEnabled(objPanel2)
        Call doSwitchControlEnabled(objPanel3)
        Call doSwitchControlEnabled(objPanel4)
        bIsWorking = False
    End Sub

#Region "DataProcessFramework"
    ''' <summary>
    ''' Starts a backup file. It overwrites the file with the XML declaration, opens the root data
    ''' element with the type and backup time as attributes, and opens the list element named by
    ''' sHeaderName ("statuses" or "dms"). These elements stay open until doProcessData_MakeFooter
    ''' closes them.
    ''' </summary>
    Private Sub doProcessData_MakeHeader(ByVal sOutputFile As String, ByVal sHeaderName As String, e As enumBackupType)
        Dim sb As New StringBuilder

        sb.Append("<?xml version=""1.0"" encoding=""UTF-8""?>")
        sb.Append("<data type=""")
        Select Case e
            Case enumBackupType.Status
                sb.Append("status")
            Case enumBackupType.Fav
                sb.Append("fav")
            Case enumBackupType.PMInbox
                sb.Append("pminbox")
            Case enumBackupType.PMOutbox
                sb.Append("pmoutbox")
        End Select
        sb.Append("""")
        ' The backup time uses the current culture's default date format, and the exporters copy
        ' it as text.
        sb.Append(" backuptime=""" & Now.ToString & """>")
        sb.Append("<" & sHeaderName & ">")

        IO.File.WriteAllText(sOutputFile, sb.ToString)
    End Sub

    ''' <summary>
    ''' Appends one API page of statuses as XML. An iStartIndex or iDataToProcess that is not
    ''' positive means "from 0" or "to the end" respectively. For each item it may fetch the
    ''' replied-to and reposted originals, depending on bShowIRT and bShowRP, and nests them inside
    ''' the status element.
    ''' </summary>
    Private Sub doProcessData_Status(ByVal objData As Object, ByVal sOutputFile As String,
                                    ByVal bShowIRT As Boolean, ByVal bShowRP As Boolean,
                                    Optional iStartIndex As Integer = -1, Optional iDataToProcess As Integer = -1)
        '检查输入数据
        Dim objCode As objData = objData
        Dim lstData As ArrayList = objCode.oData

        Dim i As Integer
        Dim os As objFFStatus
        Dim sb As New StringBuilder
        Dim lstTempRelatedUser As New ArrayList
        Dim objInQuery As Object
        Dim objqRes As objFFStatus 'IRT that requires looking up
        Dim u As objFFUserSimple

        sb.Clear()
        lstTempRelatedUser.Clear()
        '处理数据
        Dim iIndexStart As Integer = IIf(iStartIndex > 0, iStartIndex, 0)
        ' An iStartIndex of 20 and iDataToProcess of 40 give indices 20 to 59. The range can go
        ' past the list's end, which the check on the next lines handles by stopping early.
        Dim iIndexEnd As Integer = IIf(iDataToProcess > 0, iIndexStart + iDataToProcess - 1, lstData.Count - 1)
        For i = iIndexStart To iIndexEnd
            If i > lstData.Count - 1 Then Exit For
            os = lstData(i)
            ' The status element is built unsealed so that the in_reply_to_data and repost_data
            ' elements can be nested inside it before the closing tag is appended below.
            sb.Append(doProcessData_MakeXMLNode_Status("status", False, os, lstTempRelatedUser))
            ' Each original is fetched with one extra API call. If the call returns anything other
            ' than an objFFStatus, it is silently left out.
            If bShowIRT And Not String.IsNullOrEmpty(os.sIRT_ID) Then
                Call doUpdateStatus("正在下载 " & os.sID & " 的回复源 " & os.sIRT_ID & "...")
                objInQuery = doAPI_LoadSingleStatus(os.sIRT_ID)
                If TypeOf objInQuery Is objFFStatus Then
                    objqRes = objInQuery
                    sb.Append(doProcessData_MakeXMLNode_Status("in_reply_to_data", True, objqRes, lstTempRelatedUser))
                End If
            End If
            ' A repost original is fetched only when the status has both a repost id and a
            ' non-null objRepost.
            If bShowRP And (Not String.IsNullOrEmpty(os.sRP_ID) And os.objRepost IsNot Nothing) Then
                Call doUpdateStatus("正在下载 " & os.sID & " 的转发源 " & os.sRP_ID & "...")
                objInQuery = doAPI_LoadSingleStatus(os.sRP_ID)
                If TypeOf objInQuery Is objFFStatus Then
                    objqRes = objInQuery
                    sb.Append(doProcessData_MakeXMLNode_Status("repost_data", True, objqRes, lstTempRelatedUser))
                End If
            End If
            sb.Append("</status>")
        Next
        ' Users are merged into the form-wide list only after the whole page is built. Whether
        ' duplicates are skipped depends on how objFFUserSimple defines equality, because
        ' ArrayList.Contains uses Equals.
        For Each u In lstTempRelatedUser
            If Not lstAllUsers.Contains(u) Then lstAllUsers.Add(u)
        Next
        ' The whole page is appended in one write, after the header and any earlier pages.
        IO.File.AppendAllText(sOutputFile, sb.ToString)
    End Sub

    ''' <summary>
    ''' Appends one API page of private messages as dm elements. It uses the same index-range rules
    ''' as doProcessData_Status and merges the related users in the same way.
    ''' </summary>
    Private Sub doProcessData_PM(ByVal objData As Object, ByVal sOutputFile As String, eType As enumBackupType,
                                 Optional iStartIndex As Integer = -1, Optional iDataToProcess As Integer = -1)
        '检查输入数据
        Dim objCode As objData = objData
        Dim lstData As ArrayList = objCode.oData

        Dim i As Integer
        Dim op As objFFPM

        Dim sb As New StringBuilder
        Dim lstTempRelatedUser As New ArrayList
        sb.Clear()
        lstTempRelatedUser.Clear()

        '处理数据
        Dim iIndexStart As Integer = IIf(iStartIndex > 0, iStartIndex, 0)
        Dim iIndexEnd As Integer = IIf(iDataToProcess > 0, iIndexStart + iDataToProcess - 1, lstData.Count - 1)
        For i = iIndexStart To iIndexEnd
            If i > lstData.Count - 1 Then Exit For
            op = lstData(i)
            sb.Append(doProcessData_MakeXMLNode_PM(op, lstTempRelatedUser, eType))
        Next
        Dim u As objFFUserSimple
        For Each u In lstTempRelatedUser
            If lstAllUsers.Contains(u) = False Then lstAllUsers.Add(u)
        Next
        IO.File.AppendAllText(sOutputFile, sb.ToString)
    End Sub

    ''' <summary>
    ''' Builds one status element with id, raw id, favourite flag and sender as attributes. Child
    ''' elements hold the time, the escaped content, the source, optional reply and repost
    ''' references, and an optional attached image embedded as Base64. The sender is also recorded
    ''' in lstTempRelatedUser.
    ''' </summary>
    Private Function doProcessData_MakeXMLNode_Status(ByVal sRootName As String,
                                                      ByVal bSealEnd As Boolean,
                                                      ByVal o As objFFStatus,
                                                      ByVal lstTempRelatedUser As ArrayList) As String
        Dim sb As New StringBuilder
        sb.Clear()
        sb.Append("<" & sRootName & _
                  " id=""" & o.sID & """" & _
                  " rawid=""" & o.lRawID.ToString & """" & _
                  " fav=""" & o.bFavorited.ToString & """" & _
                  " sender=""" & o.sSND_UID & """>")

        sb.Append("<created_at>" & o.dCreatedAt.ToString & "</created_at>")
        ' Content and user names pass through SecurityElement.Escape so that characters such as <
        ' and & do not break the XML.
        sb.Append("<content>" & Security.SecurityElement.Escape(o.sContent) & "</content>")
        sb.Append("<source>" & o.sSource & "</source>")
        ' The reply and repost references are written only when both the id and the user name are
        ' present. The text exporters check for these elements, not for the ids.
        If Not String.IsNullOrEmpty(o.sIRT_ID) And Not String.IsNullOrEmpty(o.sIRT_USN) Then
            sb.Append("<in_reply_to id=""" & o.sIRT_ID & """ name=""" & Security.SecurityElement.Escape(o.sIRT_USN) & """ />")
        End If
        If Not String.IsNullOrEmpty(o.sRP_ID) And Not String.IsNullOrEmpty(o.sRP_USN) Then
            sb.Append("<repost id=""" & o.sRP_ID & """ name=""" & Security.SecurityElement.Escape(o.sRP_USN) & """ />")
        End If

        If Not String.IsNullOrEmpty(o.sIMG_URL) Then
            ' The image is downloaded during the backup, and its Base64 text is stored in the data
            ' attribute. If every download attempt fails, data is empty, and the exporters later
            ' fall back to downloading it again or using a placeholder.
            sb.Append("<attachimg url=""" & o.sIMG_URL & """" & " data=""" & doAF_DownloadFileAsBase64(sFileDesc:="图片", sURL:=o.sIMG_URL) & """ />")
        End If

        ' Nested originals (in_reply_to_data and repost_data) are closed here. Top-level statuses
        ' are left open for their caller.
        If bSealEnd Then sb.Append("</" & sRootName & ">")

        ' A user is recorded only when the sender id is known. The avatar URL is kept so that the
        ' footer can download it.
        If Not String.IsNullOrEmpty(o.sSND_UID) Then
            Dim u As New objFFUserSimple
            u.sID = o.sSND_UID
            u.sName = o.sSND_USN
            u.sAvatar = o.sSND_Avatar
            If Not lstTempRelatedUser.Contains(u) Then lstTempRelatedUser.Add(u)
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds one dm element with the time, content, both parties, and an optional irt child
    ''' holding the replied-to message. It records the other party as a related user: the sender for
    ''' the inbox, the receiver for the outbox.
    ''' </summary>
    Private Function doProcessData_MakeXMLNode_PM(ByVal o As objFFPM,
                                                    ByVal lstTempRelatedUser As ArrayList,
                                                    eType As enumBackupType) As String
        Dim objIRT As objFFPM
        Dim sb As New StringBuilder
        sb.Clear()
        sb.Append("<dm id=""" & o.lID & """>")
        sb.Append("<created_at>" & o.dCreatedAt.ToString & "</created_at>")
        sb.Append("<content>" & Security.SecurityElement.Escape(o.sContent) & "</content>")
        sb.Append("<sender uid=""" & o.sSND_UID & """ uname=""" & Security.SecurityElement.Escape(o.sSND_USN) & """ avatar=""" & o.sSND_Avatar & """ />")
        sb.Append("<receiver uid=""" & o.sRCV_UID & """ uname=""" & Security.SecurityElement.Escape(o.sRCV_USN) & """ avatar=""" & o.sRCV_Avatar & """ />")
        If o.objIRT IsNot Nothing Then
            objIRT = o.objIRT
            sb.Append("<irt id=""" & objIRT.lID & """>")
            sb.Append("<created_at>" & objIRT.dCreatedAt.ToString & "</created_at>")
            sb.Append("<content>" & Security.SecurityElement.Escape(objIRT.sContent) & "</content>")
            sb.Append("</irt>")
        End If
        sb.Append("</dm>")

        Dim u As New objFFUserSimple
        If eType = enumBackupType.PMInbox Then
            u.sID = o.sSND_UID
            u.sName = o.sSND_USN
            u.sAvatar = o.sSND_Avatar
        Else
            u.sID = o.sRCV_UID
            u.sName = o.sRCV_USN
            u.sAvatar = o.sRCV_Avatar
        End If
        If lstTempRelatedUser.Contains(u) = False Then lstTempRelatedUser.Add(u)
        Return sb.ToString
    End Function

    '处理所有记录的用户数据
    Private Function doProcessData_MakeRelatedUsersData() As String
        '遍历所有记录到的用户，补充用户头像（将URL转换为Base64)
        Call doUpdateStatus("开始处理相关用户信息...")
        '生成所有用户的数据
        Dim u As objFFUserSimple
        ' Writes one user element per collected user. Each avatar is downloaded now and embedded
        ' as Base64, or left empty if the download failed three times.
        Dim sb As New StringBuilder
        sb.Clear()
        sb.Append("<users>")
        For Each u In lstAllUsers
            sb.Append("<user id=""" & u.sID & """" & _
                        " name=""" & Security.SecurityElement.Escape(u.sName) & """" & _
                        " avatar_data=""" & doAF_DownloadFileAsBase64(sFileDesc:="用户头像", sURL:=u.sAvatar) & """/>")
        Next
        sb.Append("</users>")
        Return sb.ToString
    End Function

    '处理当前用户数据
    Private Function doProcessData_MakeCurrentUserData() As String
        '生成当前用户数据
        Call doUpdateStatus("正在完成...")
        ' Builds the baseuser block for the account being backed up: profile, registration time,
        ' counts, avatar, and page decoration colours and background image.
        Dim sb As New StringBuilder
        Dim ms As New IO.MemoryStream
        ' The avatar is held in memory as an image, so it is re-encoded as JPEG and then converted
        ' to Base64.
        oCU_AvatarImage.Save(ms, Imaging.ImageFormat.Jpeg)
        sb.Clear()
        sb.Append("<baseuser>")
        sb.Append("<profile uid=""" & sCU_UID & """ uname=""" & Security.SecurityElement.Escape(sCU_Name) & """ />")
        sb.Append("<created_at>" & dCU_RegDate.ToString & "</created_at>")

        ' The counts are the values held when the backup finished. The HTML and text exporters
        ' print them as they are.
        sb.Append("<statistics fo=""" & iCU_Fo & """ foer=""" & iCU_Foer & """ status=""" & iCU_Status & """ fav=""" & iCU_Fav & """ />")
        sb.Append("<avatar>" & Convert.ToBase64String(ms.ToArray) & "</avatar>")
        sb.Append("<decoset bgimage=""" & sCU_PF_BGImageURL & """")
        sb.Append(" bgdata=""" & doAF_DownloadFileAsBase64(sFileDesc:="用户空间背景", sURL:=sCU_PF_BGImageURL) & """")
        sb.Append(" bg=""" & sCU_PF_BGColor & """" & _
                    " text=""" & sCU_PF_TextColor & """" & _
                    " link=""" & sCU_PF_LinkColor & """")
        sb.Append(" sidefill=""" & sCU_PF_SideFillColor & """" & _
                    " sideborder=""" & sCU_PF_SideBorderColor & """" & _
                    " isbgtiled=""" & bCU_PF_BGTile.ToString & """ />")

        sb.Append("</baseuser>")
        Return sb.ToString
    End Function

    '封底
    Private Sub doProcessData_MakeFooter(ByVal sOutputFile As String, ByVal sFooterName As String)
        ' Closes the document that doProcessData_MakeHeader opened. The order matters: the list
        ' element closes first, then the users and baseuser blocks are added as siblings, and the
        ' root closes last.
        Dim sb As New StringBuilder
        sb.Clear()
        sb.Append("</" & sFooterName & ">")
        sb.Append(doProcessData_MakeRelatedUsersData())
        sb.Append(doProcessData_MakeCurrentUserData())

        sb.Append("</data>")

        ' This append is what makes the backup file well-formed XML. A run that never reaches it
        ' leaves an unclosed file that XmlDocument.Load will reject.
        IO.File.AppendAllText(sOutputFile, sb.ToString)
    End Sub
#End Region

#Region "Export Framework"
    ''' <summary>
    ''' Entry point for export. It picks the format from the option buttons and the source file,
    ''' either from a dialog or from the last backup. It then asks for the destination: a folder for
    ''' HTML, or a file for the other formats. Finally it hands everything to the three-argument
    ''' overload.
    ''' </summary>
    Private Sub doExportData(bForceSelectFile As Boolean)
        Dim eType As enumBackupExportType
        If optExport_TXT.Checked Then eType = enumBackupExportType.TXT
        If optExport_HTML.Checked Then eType = enumBackupExportType.HTML
        If optExport_XML.Checked Then eType = enumBackupExportType.XML
        If optExport_JSON.Checked Then eType = enumBackupExportType.JSON

        ' With bForceSelectFile False, the open-file dialog is not shown. Its FileName is set to
        ' the last backup so that both paths read the source from cmdOpenFile.FileName.
        Dim dr As DialogResult
        If bForceSelectFile Then
            With cmdOpenFile
                .Title = "选择已保存的的备份文件"
                .InitialDirectory = sSYS_AppPath
                .FileName = ""
                .Filter = "备份文件（*.xml）|*.xml"
                .Multiselect = False
            End With
            dr = cmdOpenFile.ShowDialog
        Else
            cmdOpenFile.FileName = sLastOutputFN
            dr = DialogResult.OK
        End If
        If dr = Windows.Forms.DialogResult.Cancel Then Exit Sub

        ' HTML export needs a folder, because it writes several pages plus images, css and js. A
        ' backslash is appended because the overload builds the subfolder path by plain
        ' concatenation.
        If eType = enumBackupExportType.HTML Then
            cmdFolder.Description = "请选择导出位置（饭盒会自动新建一个文件夹）"
            If cmdFolder.ShowDialog = DialogResult.Cancel Then Exit Sub
            Call doExportData(eType, cmdOpenFile.FileName, cmdFolder.SelectedPath & "\")
        Else
            With cmdSaveFile
                .Title = "选择导出文件的保存路径"
                .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                .FileName = ""
                ' The JSON format is saved with a .txt filter, like plain text.
                Select Case eType
                    Case enumBackupExportType.TXT
                        .Filter = "文本文件（*.txt）|*.txt"
                    Case enumBackupExportType.XML
                        .Filter = "XML（*.xml）|*.xml"
                    Case enumBackupExportType.JSON
                        .Filter = "JSON文本（*.txt）|*.txt"
                End Select
            End With
            If cmdSaveFile.ShowDialog = DialogResult.Cancel Then Exit Sub
            Call doExportData(eType, cmdOpenFile.FileName, cmdSaveFile.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Does the export work. It checks that the destination is writable, loads the backup XML
    ''' (pre-splitting images out of very large files), reads the data type from the root's type
    ''' attribute, and dispatches to XML copy, JSON, text or HTML output.
    ''' </summary>
    Private Sub doExportData(e As enumBackupExportType, f As String, sf As String)
        '检查文件是否可写
        If e = enumBackupExportType.HTML Then
            Try
                ' Each HTML export gets its own subfolder named after the user id and a
                ' yyyyMMddHHmmss timestamp. sf is updated so that every later path points inside
                ' it.
                sf = sf & sCU_UID & "-" & Now.ToString("yyyyMMddHHmmss") & "\"
                IO.Directory.CreateDirectory(sf)
            Catch ex As Exception
                MsgBox("创建导出目录失败，请检查是否有足够的权限或磁盘是否已满。" & vbNewLine & _
                       "目录名称：" & sf & vbNewLine & _
                       "异常信息：" & ex.Message, MsgBoxStyle.Exclamation, "错误")
                Exit Sub
            End Try

        Else
            Try
                ' Writes and then deletes a test file to prove the destination is writable. The
                ' file is removed so that the XML branch's File.Copy does not find an existing
                ' target.
                IO.File.WriteAllText(sf, "test")
                IO.File.Delete(sf)
            Catch ex As Exception
                MsgBox("创建导出文件失败，请检查是否有足够的权限或磁盘是否已满。" & vbNewLine & _
                       "文件名称：" & sf & vbNewLine & _
                       "异常信息：" & ex.Message, MsgBoxStyle.Exclamation, "错误")
                Exit Sub
            End Try
        End If


        '处理导出数据
        Dim xD As New XmlDocument
        ' Setting XmlResolver to Nothing stops Load from resolving external resources referenced
        ' by the document.
        xD.XmlResolver = Nothing
        Dim sDataType As String = String.Empty
        Try
            Dim fi As New IO.FileInfo(f)
            ' Files up to 104857600 bytes (100 MiB) load directly. Larger files are first streamed
            ' into a copy whose embedded images are moved out to separate files, so that the
            ' document loaded into memory is much smaller.
            If fi.Length <= 104857600 Then
                '导入文件
                xD.Load(f)
            Else
                Dim rR As MsgBoxResult
                rR = MsgBox("您的备份文件较大，这通常由于备份含有很多图片，将会导致导出缓慢、程序卡住、内存溢出等各种不可控的问题。" & vbNewLine & _
                        "饭盒将对图片进行先行保存，然后再进行导出，要继续吗？", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Oops")
                If rR = MsgBoxResult.Yes Then
                    MsgBox("即将开始导出备份图片到程序目录，如果您的图片很多，将花费较长时间，在此过程中，饭盒将暂时停止响应，请耐心等待程序处理完成，不要强行关闭程序。", MsgBoxStyle.Information, "提示")
                    ' Temporary files live under the process's current directory, not the export
                    ' target. The cleanup at the end of the text/HTML branch removes them.
                    Dim sFN2 As String = Environment.CurrentDirectory & "\_export_comp_.xml"
                    Dim sPicD As String = Environment.CurrentDirectory & "\_export_img_\"
                    Dim sPicFN As String
                    Try
                        If Not IO.Directory.Exists(sPicD) Then IO.Directory.CreateDirectory(sPicD)
                        ' Copies the document node by node with a streaming reader and writer, so
                        ' the large file is never held in memory whole. Node types without a Case,
                        ' such as comments, CDATA and insignificant whitespace, are dropped from
                        ' the copy.
                        Using xR As XmlReader = XmlReader.Create(f)
                            Using xW As XmlWriter = XmlWriter.Create(sFN2)
                                While xR.Read()
                                    Select Case xR.NodeType

                                        Case XmlNodeType.Element
                                            xW.WriteStartElement(xR.Prefix, xR.Name, xR.NamespaceURI)
                                            ' For each attachimg element, the Base64 image is
                                            ' decoded into the temp image folder, and the data
                                            ' attribute is replaced by "@" plus the file name.
                                            ' doExportData_MakeHTMLOutput_StatusBody recognizes
                                            ' that prefix and copies the file instead of decoding
                                            ' Base64.
                                            If xR.Name = "attachimg" Then
                                                sPicFN = xR.GetAttribute("url")
                                                ' The file name is the MD5 hex of the URL joined to
                                                ' the URL's last path segment, so different URLs
                                                ' ending in the same name get different files.
                                                sPicFN = doAF_CalculateStringMD5(sPicFN) & "_" & sPicFN.Substring(sPicFN.LastIndexOf("/") + 1)
                                                ' An empty data attribute writes no file, but the
                                                ' "@" reference is still written. The HTML step then
                                                ' finds no temp file and skips the copy.
                                                If Not String.IsNullOrEmpty(xR.GetAttribute("data")) Then doAF_SaveBase64(xR.GetAttribute("data"), sPicD, sPicFN)
                                                xW.WriteAttributeString("url", xR.GetAttribute("url"))
                                                xW.WriteAttributeString("data", "@" & sPicFN)
                                            Else
                                                xW.WriteAttributes(xR, True)
                                            End If
                                            ' An empty element such as <attachimg ... /> produces
                                            ' no EndElement node from the reader, so it must be
                                            ' closed here or the writer would nest the following
                                            ' siblings inside it.
                                            If xR.IsEmptyElement Then
                                                xW.WriteEndElement()
                                            End If

                                        Case XmlNodeType.Text
                                            xW.WriteString(xR.Value)

                                        Case XmlNodeType.EndElement
                                            xW.WriteFullEndElement()

                                        ' The XML declaration is not copied explicitly, because
                                        ' the writer emits its own when it starts the document.
                                        Case XmlNodeType.XmlDeclaration
                                        Case XmlNodeType.ProcessingInstruction
                                            xW.WriteProcessingInstruction(xR.Name, xR.Value)

                                        Case XmlNodeType.SignificantWhitespace
                                            xW.WriteWhitespace(xR.Value)
                                    End Select
                                End While
                            End Using
                        End Using
                        ' The preprocessed copy replaces the original as the loaded document. All
                        ' later reading, except the XML branch's file copy, sees "@" references
                        ' instead of Base64 image data.
                        xD.Load(sFN2)
                    Catch exIO As IO.IOException
                        ' The HRESULT of the IO exception is compared with a specific value to
                        ' choose between the disk-space message and a generic I/O message.
                        Dim iRC As Integer = Runtime.InteropServices.Marshal.GetHRForException(exIO)
                        If iRC = -2147024784 Then
                            MsgBox("磁盘空间不足，无法预存图片，请将饭盒退出，将所有程序文件放到一个空间比较充裕的盘符下，然后再试一次。", MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "错误")
                        Else
                            MsgBox("预处理备份文件时发生I/O错误：" & exIO.Message & "请联系程序作者进行处理。", MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "错误")
                        End If
                        Exit Sub
                    Catch ex As Exception
                        MsgBox("预处理备份文件失败：" & ex.Message & "请联系程序作者进行处理。", MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "错误")
                        Exit Sub
                    End Try
                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MsgBox("载入XML文件时发生错误：" & ex.Message & vbNewLine & _
                   "请确认导入的文件是有效的备份文件，或联系程序作者进行解决。", MsgBoxStyle.Exclamation, "错误")
            Exit Sub
        End Try

        ' The export format and the XPath used below depend on this lower-cased root attribute:
        ' "status", "fav", "pminbox" or "pmoutbox".
        sDataType = xD.SelectSingleNode("/data").Attributes("type").InnerText.ToLower

        '输出数据
        If e = enumBackupExportType.XML Then
            Try
                ' XML export copies the original source file byte for byte, not the loaded
                ' document, so a large file keeps its embedded images here.
                IO.File.Copy(f, sf)
                MsgBox("导出成功！文件已保存到" & sf, MsgBoxStyle.Information, "提示")
            Catch ex As Exception
                MsgBox("导出失败：" & ex.Message, MsgBoxStyle.Exclamation, "错误")
            End Try
        ElseIf e = enumBackupExportType.JSON Then
            Try
                ' Converts the whole data element, including embedded Base64 images, into JSON
                ' with Newtonsoft's XML-to-JSON mapping, and writes it as UTF-8.
                IO.File.WriteAllText(sf, JsonConvert.SerializeXmlNode(xD.SelectSingleNode("/data")), Encoding.UTF8)
                MsgBox("导出成功！文件已保存到" & sf, MsgBoxStyle.Information, "提示")
            Catch ex As Exception
                MsgBox("导出失败：" & ex.Message, MsgBoxStyle.Exclamation, "错误")
            End Try
        Else
            If e = enumBackupExportType.HTML Then
                Dim iCount As Integer = 0
                Select Case sDataType
                    Case "status", "fav"
                        iCount = xD.SelectNodes("/data/statuses/status").Count
                    Case "pminbox", "pmoutbox"
                        iCount = xD.SelectNodes("/data/dms/dm").Count
                End Select
                ' A warning only. The export continues after the message box regardless of the
                ' count.
                If iCount > 10000 Then MsgBox("注意！等待导出的数据非常多，可能需要较长的时间完成操作。" & vbNewLine & _
                                              "在此过程中，饭盒会暂时停止响应，系统可能会询问是否关闭本程序，请等待程序完成操作，不要强行关闭饭盒！", MsgBoxStyle.Exclamation, "提示")
            End If

            Select Case sDataType
                Case "status", "fav"
                    Select Case e
                        Case enumBackupExportType.TXT
                            Dim sb As New StringBuilder
                            sb.Clear()
                            ' Favourites are labelled differently in the header, and bIsStatus is
                            ' False for them. The text output therefore shows reply names but
                            ' omits nested originals and repost lines for favourites.
                            sb.Append(doExportData_MakePureTextHeader(xD, IIf(sDataType = "status", "消息", "收藏")))
                            For Each xN As XmlNode In xD.SelectNodes("/data/statuses/status")
                                sb.Append(doExportData_MakePureTextNode_Status(xN, , sDataType = "status"))
                            Next
                            IO.File.WriteAllText(sf, sb.ToString)
                            MsgBox("导出成功！文件已保存到" & sf, MsgBoxStyle.Information, "提示")
                        Case enumBackupExportType.HTML
                            Call doExportData_MakeHTMLOutput_Status(xD, sDataType, sf)
                    End Select

                Case "pminbox", "pmoutbox"
                    Select Case e
                        Case enumBackupExportType.TXT
                            Dim sb As New StringBuilder
                            sb.Clear()
                            sb.Append(doExportData_MakePureTextHeader(xD, "私信" & IIf(sDataType = "pminbox", "收", "发") & "件箱"))
                            For Each xN As XmlNode In xD.SelectNodes("/data/dms/dm")
                                sb.Append(doExportData_MakePureTextNode_PM(xN))
                            Next
                            IO.File.WriteAllText(sf, sb.ToString)
                            MsgBox("导出成功！文件已保存到" & sf, MsgBoxStyle.Information, "提示")
                        Case enumBackupExportType.HTML
                            Call doExportData_MakeHTMLOutput_PM(xD, sDataType, sf)
                    End Select
            End Select

            '清理工作
            If IO.File.Exists(Environment.CurrentDirectory & "\_export_comp_.xml") Then IO.File.Delete(Environment.CurrentDirectory & "\_export_comp_.xml")
            ' Cleanup of the large-file temp copy and extracted images runs only after text or
            ' HTML export. It deletes files one by one because Directory.Delete without recursion
            ' needs an empty folder.
            If IO.Directory.Exists(Environment.CurrentDirectory & "\_export_img_") Then
                For Each sfn As String In IO.Directory.GetFiles(Environment.CurrentDirectory & "\_export_img_")
                    IO.File.Delete(sfn)
                Next
                IO.Directory.Delete(Environment.CurrentDirectory & "\_export_img_")
            End If
        End If
    End Sub
#End Region

    'TXT导出框架
    Private Function doExportData_MakePureTextHeader(x As XmlDocument, sDataType As String) As String
        ' Builds the text export's banner: user name and id, backup time, registration time and
        ' the four counts, framed by 64-character "=" lines. sDataType is the display label passed
        ' by the caller, not the raw type attribute.
        Dim sb As New StringBuilder
        With sb
            .Clear()
            .Append(New String("=", 64)) : .Append(vbNewLine)
            .Append(x.SelectSingleNode("/data/baseuser/profile").Attributes("uname").InnerText) : .Append("（" & x.SelectSingleNode("/data/baseuser/profile").Attributes("uid").InnerText & "）")
            .Append("的饭否" & sDataType & "备份") : .Append(vbNewLine)
            .Append("备份时间：" & x.SelectSingleNode("/data").Attributes("backuptime").InnerText) : .Append(vbNewLine)
            .Append(New String("=", 64)) : .Append(vbNewLine)
            .Append("用户信息：")
            .Append(x.SelectSingleNode("/data/baseuser/profile").Attributes("uname").InnerText) : .Append("（" & x.SelectSingleNode("/data/baseuser/profile").Attributes("uid").InnerText & "）") : .Append(vbNewLine)
            .Append("注册时间：" & x.SelectSingleNode("/data/baseuser/created_at").InnerText) : .Append(vbNewLine)
            .Append("数据统计：") : .Append("关注（" & x.SelectSingleNode("/data/baseuser/statistics").Attributes("fo").InnerText & "） ") _
                                 : .Append("关注者（" & x.SelectSingleNode("/data/baseuser/statistics").Attributes("foer").InnerText & "） ") _
                                 : .Append("消息（" & x.SelectSingleNode("/data/baseuser/statistics").Attributes("status").InnerText & "） ") _
                                 : .Append("收藏（" & x.SelectSingleNode("/data/baseuser/statistics").Attributes("fav").InnerText & "） ") : .Append(vbNewLine)
            .Append(New String("=", 64)) : .Append(vbNewLine)
        End With
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Renders one status as text: content, then time and source, then reply and repost
    ''' information. It calls itself with bIndent True to print a nested original indented by a tab.
    ''' Nested calls keep bIsStatus False, so an original's own reply or repost details are not
    ''' expanded further.
    ''' </summary>
    Private Function doExportData_MakePureTextNode_Status(xN As XmlNode, Optional bIndent As Boolean = False, Optional bIsStatus As Boolean = False) As String
        Dim sb As New StringBuilder
        With sb
            .Clear()
            If bIndent Then .Append(vbTab)
            .Append(xN.SelectSingleNode("content").InnerText) : .Append(vbNewLine)
            If bIndent Then .Append(vbTab)
            .Append(xN.SelectSingleNode("created_at").InnerText & " ")
            .Append("通过 " & xN.SelectSingleNode("source").InnerText)
            If xN.SelectSingleNode("in_reply_to") IsNot Nothing Then
                .Append(" ")
                .Append("给" & xN.SelectSingleNode("in_reply_to").Attributes("name").InnerText & "的回复")
                ' The original message is expanded only when the in_reply_to_data element exists,
                ' that is, when the backup downloaded it.
                If xN.SelectSingleNode("in_reply_to_data") IsNot Nothing And bIsStatus Then
                    .Append(vbNewLine)
                    .Append(vbTab & "原消息：") : .Append(vbNewLine)
                    .Append(doExportData_MakePureTextNode_Status(xN.SelectSingleNode("in_reply_to_data"), True))
                End If
            End If
            If xN.SelectSingleNode("repost") IsNot Nothing And bIsStatus Then
                .Append(" ")
                .Append("转自" & xN.SelectSingleNode("repost").Attributes("name").InnerText)
                If xN.SelectSingleNode("repost_data") IsNot Nothing Then
                    .Append(vbNewLine)
                    .Append(vbTab & "原始消息：") : .Append(vbNewLine)
                    .Append(doExportData_MakePureTextNode_Status(xN.SelectSingleNode("repost_data"), True))
                End If
            End If
            ' Only top-level entries end with a separator line. Nested originals flow into their
            ' parent's block.
            If Not bIndent Then .Append(vbNewLine) : .Append(New String("=", 64)) : .Append(vbNewLine)
        End With
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Renders one private message as text: sender ≫ receiver, then the content and time, and the
    ''' replied-to message's content and time when an irt element exists.
    ''' </summary>
    Private Function doExportData_MakePureTextNode_PM(xN As XmlNode, Optional bIndent As Boolean = False) As String
        Dim sb As New StringBuilder
        With sb
            .Clear()
            If bIndent Then .Append(vbTab)
            .Append(xN.SelectSingleNode("sender").Attributes("uname").InnerText & "（" & xN.SelectSingleNode("sender").Attributes("uid").InnerText & "）")
            .Append("＞＞") : .Append(xN.SelectSingleNode("receiver").Attributes("uname").InnerText & "（" & xN.SelectSingleNode("receiver").Attributes("uid").InnerText & "）") : .Append("：")
            .Append(vbNewLine)
            If bIndent Then .Append(vbTab)
            .Append(xN.SelectSingleNode("content").InnerText)
            .Append(vbNewLine)
            If bIndent Then .Append(vbTab)
            .Append(xN.SelectSingleNode("created_at").InnerText)
            If xN.SelectSingleNode("irt") IsNot Nothing Then
                .Append(vbNewLine)
                .Append("回复原消息：" & xN.SelectSingleNode("irt/content").InnerText & "（" & xN.SelectSingleNode("irt/created_at").InnerText & "）")
            End If
            If Not bIndent Then .Append(vbNewLine) : .Append(New String("=", 64)) : .Append(vbNewLine)
        End With
        Return sb.ToString
    End Function

    '  HTML导出框架
    'HTML版数据导出
    '因为Status跟PM在输出规则上差别很大，因此分开处理以提高效率
    Private Sub doExportData_MakeHTMLOutput_Status(x As XmlDocument, sDataType As String, sOutputPath As String)
        ' Writes the status or favourite HTML export. It asks for the font style first, then
        ' writes pages of 100 (p1.html, p2.html and so on) or a single index.html, and finally
        ' copies the css, js and fixed images through doExportData_MakeHTMLOutput_Finishing.
        Dim sTmpStr As String
        Dim sb As New StringBuilder
        Dim sbPages_ALL As New StringBuilder
        Dim xNL As XmlNodeList = x.SelectNodes("/data/statuses/status")
        Dim bUseBetterFont As Boolean = Me.doAF_ExportHTMLSelectFont
        ' More than 3000 items on one page prompts the user. Answering No switches the checkbox to
        ' paged output for this and later exports, and Cancel aborts before any file is written.
        If Not chkExport_HTML_100perPage.Checked And xNL.Count > 3000 Then
            Select Case MsgBox("您的消息较多，全部输出到1页上的话，用浏览器查看时可能会速度缓慢以致卡到不能动，建议按100条分页进行输出。" & vbNewLine & _
                  "确认要将全部数据输出到1页上吗？", MsgBoxStyle.YesNoCancel, "提示")
                Case MsgBoxResult.Yes
                    'Pass
                Case MsgBoxResult.No
                    chkExport_HTML_100perPage.Checked = True
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If

        ' Page count is a ceiling division by 100, e.g. 250 statuses give Int(2.5) + 1 = 3 pages.
        ' The link list for all pages is built once and appended to every page.
        If chkExport_HTML_100perPage.Checked Then
            '分页输出历史记录
            'Step#1.计算页数
            Dim iPageCount As Integer = IIf(Int(xNL.Count / 100) = xNL.Count / 100, xNL.Count / 100, Int(xNL.Count / 100) + 1)
            For i As Integer = 1 To iPageCount
                ' The decoded template's placeholders are filled by the two Replace calls that
                ' follow, giving one link per page file.
                sTmpStr = doSYS_UnBase64Text("PGEgaHJlZj0ieyRwYWdlX2ZpbGVuYW1lfSI+eyRwYWdlX25vfTwvYT4=")
                sTmpStr = sTmpStr.Replace("{$page_filename}", "p" & i & ".html")
                sTmpStr = sTmpStr.Replace("{$page_no}", i.ToString)
                sbPages_ALL.Append(sTmpStr)
            Next

            'Step#2.生成页面
            For p As Integer = 1 To iPageCount
                'Step#2.1.生成一页上方的用户信息
                sb.Append(doExportData_MakeHTMLOutput_PageHeader(x, sDataType, sOutputPath, bUseBetterFont))

                'Step#2.2.把用户消息追加到主消息框
                Dim iStart As Integer = (p - 1) * 100
                ' Page p covers indices (p - 1) * 100 to (p - 1) * 100 + 99. On the last page of
                ' 250 items that is 200 to 299. The parse method finds no node for 250 to 299 and
                ' writes nothing for them.
                Dim iEnd As Integer = 99 + (p - 1) * 100
                Dim l As Integer
                For l = iStart To iEnd
                    ' sTmpStr is passed as a scratch string that the parse method overwrites. Each
                    ' call appends one status box to sb.
                    Call doExportData_MakeHTMLOutput_Status_ParseDataNode(x, l, sTmpStr, sb, sOutputPath)
                Next

                'Step#2.3.封尾
                sb.Append(doSYS_UnBase64Text("PC9kaXY+DQoJPGRpdiBjbGFzcz0iY29sZmlsbGVyMiI+PC9kaXY+DQoJPGRpdiBjbGFzcz0icGFnZWJveCI+"))
                sb.Append(sbPages_ALL.ToString)
                sb.Append(doSYS_UnBase64Text("PC9kaXY+DQoJPHNjcmlwdD4NCgkJJChkb2N1bWVudCkucmVhZHkoZnVuY3Rpb24oKSB7JCgnLmZhbmN5Ym94JykuZmFuY3lib3goKTsgJCgnI3N0YXVzcGhvdG8gaW1nJykuTG9hZEltYWdlKHRydWUsMzIwLDI0MCwnJyk7fSkNCgk8L3NjcmlwdD4NCjwvYm9keT4NCjwvaHRtbD4="))
                'Step#2.4.导出文件
                IO.File.WriteAllText(sOutputPath & "\p" & p.ToString & ".html", sb.ToString.Replace(vbTab, ""))
                sb.Clear()

            Next p

        Else
            '不分页输出历史记录
            sb.Append(doExportData_MakeHTMLOutput_PageHeader(x, sDataType, sOutputPath, bUseBetterFont))
            ' In single-page mode sbPages_ALL was never filled, so the page-link area stays empty.
            For p As Integer = 0 To xNL.Count - 1
                Call doExportData_MakeHTMLOutput_Status_ParseDataNode(x, p, sTmpStr, sb, sOutputPath)
            Next
            sb.Append(doSYS_UnBase64Text("PC9kaXY+DQoJPGRpdiBjbGFzcz0iY29sZmlsbGVyMiI+PC9kaXY+DQoJPGRpdiBjbGFzcz0icGFnZWJveCI+"))
            sb.Append(sbPages_ALL.ToString)
            sb.Append(doSYS_UnBase64Text("PC9kaXY+DQoJPHNjcmlwdD4NCgkJJChkb2N1bWVudCkucmVhZHkoZnVuY3Rpb24oKSB7JCgnLmZhbmN5Ym94JykuZmFuY3lib3goKTsgJCgnI3N0YXVzcGhvdG8gaW1nJykuTG9hZEltYWdlKHRydWUsMzIwLDI0MCwnJyk7fSkNCgk8L3NjcmlwdD4NCjwvYm9keT4NCjwvaHRtbD4="))
            IO.File.WriteAllText(sOutputPath & "\index.html", sb.ToString.Replace(vbTab, ""))
            sb.Clear()

        End If

        'Step#3.生成index.html
        Call doExportData_MakeHTMLOutput_Finishing(sOutputPath)

    End Sub

    ''' <summary>
    ''' Appends the HTML box for the status at index n. An index past the end returns Nothing and
    ''' writes nothing. The XPath query runs again on every call, so the cost grows with the
    ''' document size.
    ''' </summary>
    Private Sub doExportData_MakeHTMLOutput_Status_ParseDataNode(ByRef x As XmlDocument, ByRef n As Integer, ByRef s As String, ByRef sOutput As StringBuilder, ByRef sOutputPath As String)
        Dim xN As XmlNode = x.SelectNodes("/data/statuses/status").Item(n)
        If Not xN Is Nothing Then
            '不导出幽灵微博等无效微博
            If optSettings_DoNotExportInvalid.Checked Then
                ' With the "skip invalid" option on, statuses with empty content or a 1970
                ' creation year are left out. DateTime.Parse reads the stored date text with the
                ' current culture, which is the same culture that wrote it during the backup.
                If String.IsNullOrEmpty(xN.SelectSingleNode("content").InnerText) Or DateTime.Parse(xN.SelectSingleNode("created_at").InnerText).Year = 1970 Then Exit Sub
            End If

            'Step#3.1.添加消息框
            sOutput.Append(doSYS_UnBase64Text("PGRpdiBjbGFzcz0iY29sZmlsbGVyIj48L2Rpdj4NCgkJPGRpdiBjbGFzcz0ic3RhdHVzYm94IHNoYWRvdyI+"))
            sOutput.Append(doExportData_MakeHTMLOutput_StatusBody(xN, sOutputPath, False))  '向消息框内追加带图消息、文本消息及消息属性（时间、来源、收藏)
            Dim xN_IRT As XmlNode = xN.SelectSingleNode("in_reply_to")
            ' The reply line links to a rawid only when the downloaded original exists. Its box is
            ' then appended right after the line. Without the original, the trigger call is
            ' replaced by void(0), so the link does nothing.
            If Not xN_IRT Is Nothing Then
                '插入回复/转发信息
                s = doSYS_UnBase64Text("Jm5ic3A7eyRzdGF0dXNfaXJ0X3ByZWZpeH0mbmJzcDs8YSBocmVmPSJqYXZhc2NyaXB0OnRyaWdnZXJJUlRib3goeyRzdGF0dXNfaXJ0X3Jhd2lkfSkiIGNsYXNzPSJ1bGluZSI+eyRzdGF0dXNfaXJ0X3NjcmVlbl9uYW1lfTwvYT4mbmJzcDt7JHN0YXR1c19pcnRfc3VmZml4fTwvcD4=")
                s = s.Replace("{$status_irt_prefix}", "给")
                s = s.Replace("{$status_irt_screen_name}", Net.WebUtility.HtmlEncode(xN_IRT.Attributes("name").InnerText))
                s = s.Replace("{$status_irt_suffix}", "的回复")

                ' xN_IRT is reused for the downloaded original. It is reassigned again before the
                ' repost step.
                xN_IRT = xN.SelectSingleNode("in_reply_to_data")
                If Not xN_IRT Is Nothing Then
                    s = s.Replace("{$status_irt_rawid}", xN_IRT.Attributes("rawid").InnerText)
                    sOutput.Append(s)
                    sOutput.Append(doExportData_MakeHTMLOutput_IRTbox_Status(x, xN_IRT, sOutputPath))
                Else
                    s = s.Replace("triggerIRTbox({$status_irt_rawid})", "void(0)")
                    sOutput.Append(s)
                End If
            End If

            '插入转发信息
            xN_IRT = xN.SelectSingleNode("repost")
            ' Repost lines follow the same rules as reply lines, with the "reposted from" prefix
            ' and an empty suffix.
            If Not xN_IRT Is Nothing Then
                s = doSYS_UnBase64Text("Jm5ic3A7eyRzdGF0dXNfaXJ0X3ByZWZpeH0mbmJzcDs8YSBocmVmPSJqYXZhc2NyaXB0OnRyaWdnZXJJUlRib3goeyRzdGF0dXNfaXJ0X3Jhd2lkfSkiIGNsYXNzPSJ1bGluZSI+eyRzdGF0dXNfaXJ0X3NjcmVlbl9uYW1lfTwvYT4mbmJzcDt7JHN0YXR1c19pcnRfc3VmZml4fTwvcD4=")
                s = s.Replace("{$status_irt_prefix}", "转发自")
                s = s.Replace("{$status_irt_screen_name}", Net.WebUtility.HtmlEncode(xN_IRT.Attributes("name").InnerText))
                s = s.Replace("{$status_irt_suffix}", "")

                xN_IRT = xN.SelectSingleNode("repost_data")
                If Not xN_IRT Is Nothing Then
                    s = s.Replace("{$status_irt_rawid}", xN_IRT.Attributes("rawid").InnerText)
                    sOutput.Append(s)
                    sOutput.Append(doExportData_MakeHTMLOutput_IRTbox_Status(x, xN_IRT, sOutputPath))
                Else
                    s = s.Replace("triggerIRTbox({$status_irt_rawid})", "void(0)")
                    sOutput.Append(s)
                End If
            End If
            ' Closes the status box opened at the start of this method.
            sOutput.Append(doSYS_UnBase64Text("PC9kaXY+"))
        End If
    End Sub

    ''' <summary>
    ''' Writes the private message HTML export with the same paging, prompts and finishing steps as
    ''' the status version. Each message box shows the other party's avatar, saved into images\
    ''' under their user id.
    ''' </summary>
    Private Sub doExportData_MakeHTMLOutput_PM(x As XmlDocument, sDataType As String, sOutputPath As String)

        Dim s As String
        Dim sb As New StringBuilder
        Dim sbPages_ALL As New StringBuilder
        Dim xNL As XmlNodeList = x.SelectNodes("/data/dms/dm")
        Dim bUseBetterFont As Boolean = Me.doAF_ExportHTMLSelectFont

        If Not chkExport_HTML_100perPage.Checked And xNL.Count > 3000 Then
            Select Case MsgBox("您的消息较多，全部输出到1页上的话，用浏览器查看时可能会速度缓慢以致卡到不能动，建议按100条分页进行输出。" & vbNewLine & _
                  "确认要将全部数据输出到1页上吗？", MsgBoxStyle.YesNoCancel, "提示")
                Case MsgBoxResult.Yes
                    'Pass
                Case MsgBoxResult.No
                    chkExport_HTML_100perPage.Checked = True
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If

        ' Filled by the parse method with the other party's id for each message. It is passed by
        ' reference but only read back inside that method.
        Dim sRelatedAvatarID As String
        If chkExport_HTML_100perPage.Checked Then
            '分页输出历史记录
            'Step#1.计算页数
            Dim iPageCount As Integer = IIf(Int(xNL.Count / 100) = xNL.Count / 100, xNL.Count / 100, Int(xNL.Count / 100) + 1)
            For i As Integer = 1 To iPageCount
                s = doSYS_UnBase64Text("PGEgaHJlZj0ieyRwYWdlX2ZpbGVuYW1lfSI+eyRwYWdlX25vfTwvYT4=")
                s = s.Replace("{$page_filename}", "p" & i & ".html")
                s = s.Replace("{$page_no}", i.ToString)
                sbPages_ALL.Append(s)
            Next

            'Step#2.生成页面
            For p As Integer = 1 To iPageCount
                'Step#2.1.生成一页上方的用户信息
                sb.Append(doExportData_MakeHTMLOutput_PageHeader(x, sDataType, sOutputPath, bUseBetterFont))

                'Step#2.2.把用户消息追加到主消息框
                Dim iStart As Integer = (p - 1) * 100
                Dim iEnd As Integer = 99 + (p - 1) * 100
                Dim l As Integer
                For l = iStart To iEnd
                    ' Each call renders one message at index l. Indices past the end are skipped,
                    ' as on status pages.
                    Call doExportData_MakeHTMLOutput_PM_ParseDataNodeFromXML(l, x, s, sDataType, sRelatedAvatarID, sOutputPath, sb)
                Next

                'Step#2.3.封尾
                sb.Append(doSYS_UnBase64Text("PC9kaXY+DQoJPGRpdiBjbGFzcz0iY29sZmlsbGVyMiI+PC9kaXY+DQoJPGRpdiBjbGFzcz0icGFnZWJveCI+"))
                sb.Append(sbPages_ALL.ToString)
                sb.Append(doSYS_UnBase64Text("PC9kaXY+DQoJPHNjcmlwdD4NCgkJJChkb2N1bWVudCkucmVhZHkoZnVuY3Rpb24oKSB7JCgnLmZhbmN5Ym94JykuZmFuY3lib3goKTsgJCgnI3N0YXVzcGhvdG8gaW1nJykuTG9hZEltYWdlKHRydWUsMzIwLDI0MCwnJyk7fSkNCgk8L3NjcmlwdD4NCjwvYm9keT4NCjwvaHRtbD4="))
                'Step#2.4.导出文件
                IO.File.WriteAllText(sOutputPath & "\p" & p.ToString & ".html", sb.ToString.Replace(vbTab, ""))
                sb.Clear()

            Next p

        Else
            '不分页输出历史记录
            sb.Append(doExportData_MakeHTMLOutput_PageHeader(x, sDataType, sOutputPath, bUseBetterFont))

            For p As Integer = 0 To xNL.Count - 1
                Call doExportData_MakeHTMLOutput_PM_ParseDataNodeFromXML(p, x, s, sDataType, sRelatedAvatarID, sOutputPath, sb)
            Next
            sb.Append(doSYS_UnBase64Text("PC9kaXY+DQoJPGRpdiBjbGFzcz0iY29sZmlsbGVyMiI+PC9kaXY+DQoJPGRpdiBjbGFzcz0icGFnZWJveCI+"))
            sb.Append(sbPages_ALL.ToString)
            sb.Append(doSYS_UnBase64Text("PC9kaXY+DQoJPHNjcmlwdD4NCgkJJChkb2N1bWVudCkucmVhZHkoZnVuY3Rpb24oKSB7JCgnLmZhbmN5Ym94JykuZmFuY3lib3goKTsgJCgnI3N0YXVzcGhvdG8gaW1nJykuTG9hZEltYWdlKHRydWUsMzIwLDI0MCwnJyk7fSkNCgk8L3NjcmlwdD4NCjwvYm9keT4NCjwvaHRtbD4="))
            IO.File.WriteAllText(sOutputPath & "\index.html", sb.ToString.Replace(vbTab, ""))
            sb.Clear()

        End If

        Call doExportData_MakeHTMLOutput_Finishing(sOutputPath)

    End Sub

    ''' <summary>
    ''' Appends the HTML box for the private message at index n. The other party is the sender for
    ''' the inbox and the receiver for any other type. Their avatar is written to
    ''' images\&lt;uid&gt;.jpg from the users block, or replaced by a blank resource image when
    ''' missing. The same file is rewritten for every message with that user.
    ''' </summary>
    Private Sub doExportData_MakeHTMLOutput_PM_ParseDataNodeFromXML(ByRef n As Integer, ByRef x As XmlDocument, ByRef s As String, ByRef sDataType As String, ByRef sRelatedAvatarID As String, ByRef sOutputPath As String, ByRef sOutput As StringBuilder)
        Dim xN As XmlNode = x.SelectNodes("/data/dms/dm").Item(n)
        If Not xN Is Nothing Then
            '不导出幽灵私信等无效微博
            If optSettings_DoNotExportInvalid.Checked Then
                ' The same invalid-entry filter as for statuses: empty content or a 1970 date
                ' skips the message.
                If String.IsNullOrEmpty(xN.SelectSingleNode("content").InnerText) Or DateTime.Parse(xN.SelectSingleNode("created_at").InnerText).Year = 1970 Then Exit Sub
            End If

            s = doSYS_UnBase64Text("PGRpdiBjbGFzcz0iY29sZmlsbGVyIj48L2Rpdj4NCgk8ZGl2IGNsYXNzPSJwbWJveCBzaGFkb3ciPg0KCQk8ZGl2IGNsYXNzPSJwbV9hdmF0YXIiPjxpbWcgc3JjPSJpbWFnZXMveyRwbV9hdmF0YXJ9IiB3aWR0aD0iNDgiIGhlaWdodD0iNDgiIC8+PC9kaXY+DQoJCTxkaXYgY2xhc3M9InBtX2NvbnRlbnQiPg0KCQkJPHA+eyRwbV9zb3VyY2VwcmVmaXh9Jm5ic3A7PGEgaHJlZj0iaHR0cDovL2ZhbmZvdS5jb20veyRwbV9zb3VyY2VfdWlkfSI+eyRwbV9zb3VyY2V9PC9hPu+8mnskcG1fY29udGVudH08L3A+DQoJCQk8cCBjbGFzcz0iciBmb250X3MgZ3JheSI+PGEgaHJlZj0iamF2YXNjcmlwdDp2b2lkKDApIiBjbGFzcz0idWxpbmUiPnskc3RhdHVzX3RpbWV9PC9hPjwvcD4=")
            If sDataType = "pminbox" Then
                '接收的私信
                sRelatedAvatarID = xN.SelectSingleNode("sender").Attributes("uid").InnerText
                s = s.Replace("{$pm_sourceprefix}", "来自")
                s = s.Replace("{$pm_source_uid}", Net.WebUtility.HtmlEncode(sRelatedAvatarID))
                s = s.Replace("{$pm_source}", Net.WebUtility.HtmlEncode(xN.SelectSingleNode("sender").Attributes("uname").InnerText))
            Else
                '发送的私信
                sRelatedAvatarID = xN.SelectSingleNode("receiver").Attributes("uid").InnerText
                s = s.Replace("{$pm_sourceprefix}", "发给")
                s = s.Replace("{$pm_source_uid}", Net.WebUtility.HtmlEncode(sRelatedAvatarID))
                s = s.Replace("{$pm_source}", Net.WebUtility.HtmlEncode(xN.SelectSingleNode("receiver").Attributes("uname").InnerText))
            End If
            s = s.Replace("{$pm_avatar}", Net.WebUtility.HtmlEncode(sRelatedAvatarID & ".jpg"))
            ' Looks up the stored avatar by user id in the users block that the backup footer
            ' wrote.
            Dim xN2 As XmlNode = x.SelectSingleNode("/data/users/user[@id='" & sRelatedAvatarID & "']")
            If xN2 IsNot Nothing Then
                If Not String.IsNullOrEmpty(xN2.Attributes("avatar_data").InnerText) Then
                    doAF_SaveBase64(xN2.Attributes("avatar_data").InnerText, sOutputPath & "images\", sRelatedAvatarID & ".jpg")
                Else
                    '没有头像（一般是用户数据被保存时对方已取消关注所致，用一张空白图替代
                    doAF_SaveBase64(doAF_ReadResourceImageToBase64(My.Resources.no_avatar), sOutputPath & "images\", sRelatedAvatarID & ".jpg")
                End If
            Else
                '没有头像
                doAF_SaveBase64(doAF_ReadResourceImageToBase64(My.Resources.no_avatar), sOutputPath & "images\", sRelatedAvatarID & ".jpg")
            End If

            ' Message text and time are HTML-encoded before insertion, so markup characters show
            ' as text.
            s = s.Replace("{$pm_content}", Net.WebUtility.HtmlEncode(xN.SelectSingleNode("content").InnerText))
            s = s.Replace("{$status_time}", Net.WebUtility.HtmlEncode(xN.SelectSingleNode("created_at").InnerText))
            sOutput.Append(s)

            '原消息（回复）
            xN2 = xN.SelectSingleNode("irt")
            ' A replied-to message adds an extra block holding its content only. Its time is not
            ' shown in HTML.
            If xN2 IsNot Nothing Then
                s = doSYS_UnBase64Text("PGRpdiBjbGFzcz0icG1faXJ0Ym94Ij7lm57lpI3ljp/mlofvvJp7JHBtX2lydGNvbnRlbnR9PC9kaXY+")
                s = s.Replace("{$pm_irtcontent}", Net.WebUtility.HtmlEncode(xN2.SelectSingleNode("content").InnerText))
                sOutput.Append(s)
            End If

            sOutput.Append(doSYS_UnBase64Text("PC9kaXY+DQoJCTxkaXYgY2xhc3M9ImNsZWFyIj48L2Rpdj4NCgk8L2Rpdj4="))
        End If
    End Sub

    ''' <summary>
    ''' Builds the start of every HTML page: the document head with fonts and the user's page
    ''' colours, and the profile summary block. As side effects it writes images\_bg.jpg from the
    ''' stored background and images\&lt;uid&gt;.jpg from the stored avatar. Both files are
    ''' rewritten once per page.
    ''' </summary>
    Private Function doExportData_MakeHTMLOutput_PageHeader(x As XmlDocument, sDataType As String, sOutputPath As String,
                                             bUseBetterFont As Boolean) As String
        '打开HTML文本/设置标题
        Dim s As String = String.Empty
        Dim sb As New StringBuilder
        'Step#0.HTML Header
        s = doSYS_UnBase64Text("PCFET0NUWVBFIGh0bWwgUFVCTElDICItLy9XM0MvL0RURCBYSFRNTCAxLjAgVHJhbnNpdGlvbmFsLy9FTiIgImh0dHA6Ly93d3cudzMub3JnL1RSL3hodG1sMS9EVEQveGh0bWwxLXRyYW5zaXRpb25hbC5kdGQiPgo8aHRtbCB4bWxucz0iaHR0cDovL3d3dy53My5vcmcvMTk5OS94aHRtbCI+CjxoZWFkPgo8bWV0YSBodHRwLWVxdWl2PSJDb250ZW50LVR5cGUiIGNvbnRlbnQ9InRleHQvaHRtbDsgY2hhcnNldD11dGYtOCIgLz4KPGxpbmsgcmVsPSJzdHlsZXNoZWV0IiBocmVmPSJjc3Mvc3R5bGUuY3NzIiB0eXBlPSJ0ZXh0L2NzcyIgY2hhcnNldD0idXRmLTgiIC8+CjxsaW5rIHJlbD0ic3R5bGVzaGVldCIgaHJlZj0iY3NzL2pxdWVyeS5mYW5jeWJveC5jc3MiIHR5cGU9InRleHQvY3NzIiBjaGFyc2V0PSJ1dGYtOCIgLz4KPHNjcmlwdCBzcmM9ImpzL2pxdWVyeS0xLjExLjEubWluLmpzIj48L3NjcmlwdD4KPHNjcmlwdCBzcmM9ImpzL2pzLmpzIj48L3NjcmlwdD4KPHNjcmlwdCBzcmM9ImpzL2pxdWVyeS5mYW5jeWJveC5wYWNrLmpzIj48L3NjcmlwdD4KPHN0eWxlPgoJYm9keSB7YmFja2dyb3VuZDp7JHVzZXJpbmZvX2JnY29sb3J9IHVybCgnaW1hZ2VzL19iZy5qcGcnKSB7JHVzZXJpbmZvX2lzYmd0aWxlZH0gZml4ZWQgdG9wIGxlZnQ7IGNvbG9yOnskdXNlcmluZm9fdGV4dGNvbG9yfTt9Cglib2R5IHtmb250LXNpemU6eyRmb250X3NpemV9OyBmb250LWZhbWlseTp7JGZvbnQtZmFtaWx5fX0KCWEge2NvbG9yOnskdXNlcmluZm9fbGlua2NvbG9yfX0KPC9zdHlsZT4KPHRpdGxlPnskZGF0YWluZm9fdGl0bGV9PC90aXRsZT4KPC9oZWFkPg==")
        ' True comes from doAF_ExportHTMLSelectFont's Yes answer and selects the larger font
        ' stack. False selects the smaller serif font.
        If bUseBetterFont Then
            s = s.Replace("{$font_size}", "1em")
            s = s.Replace("{$font-family}", """Lucida Grande"", Helvetica, Arial, ""Hiragino Sans GB"", ""Hiragino Sans GB W3"", ""Microsoft Yahei"", ""SimSun"", sans-serif !important")
        Else
            s = s.Replace("{$font_size}", "14px")
            s = s.Replace("{$font-family}", """宋体"", SimSun")
        End If

        s = s.Replace("{$datainfo_title}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/profile").Attributes("uname").InnerText & "的饭否" & IIf(sDataType = "status", "消息", IIf(sDataType = "fav", "收藏", "私信")) & "备份"))

        'Step#1.用户头像背景
        s = s.Replace("{$userinfo_bgcolor}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/decoset").Attributes("bg").InnerText))
        ' The isbgtiled attribute holds Boolean.ToString text ("True" or "False"), which VB
        ' converts implicitly for the If test.
        If x.SelectSingleNode("/data/baseuser/decoset").Attributes("isbgtiled").InnerText Then
            s = s.Replace("{$userinfo_isbgtiled}", "repeat")
        Else
            s = s.Replace("{$userinfo_isbgtiled}", "no-repeat")
        End If
        s = s.Replace("{$userinfo_textcolor}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/decoset").Attributes("text").InnerText))
        s = s.Replace("{$userinfo_linkcolor}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/decoset").Attributes("link").InnerText))
        doAF_SaveBase64(x.SelectSingleNode("/data/baseuser/decoset").Attributes("bgdata").InnerText, sOutputPath & "images\", "_bg.jpg")
        sb.Append(s) : s = String.Empty

        'Step#2.用户信息概要
        s = doSYS_UnBase64Text("PGJvZHk+DQoJPGRpdiBjbGFzcz0iY29udGVudCIgaWQ9ImNvbnRlbnQiPg0KCQk8ZGl2IGNsYXNzPSJ1c2VyaW5mbyBzaGFkb3cgcmFkaXVzX2JvcmRlciIgc3R5bGU9ImJhY2tncm91bmQ6eyR1c2VyaW5mb19zaWRlYmFyX2ZpbGxfY29sb3J9OyBib3JkZXI6MXB4IHNvbGlkIHskdXNlcmluZm9fc2lkZWJhcl9ib3JkZXJfY29sb3J9OyBjb2xvcjp7JHVzZXJpbmZvX3RleHRfY29sb3J9OyI+DQoJCQk8ZGl2IGNsYXNzPSJ1c2VyYXZhdGFyIj48aW1nIHNyYz0iaW1hZ2VzL3skdXNlcmluZm9faWR9LmpwZyIgd2lkdGg9Ijk2IiBoZWlnaHQ9Ijk2IiAvPjwvZGl2Pg0KCQkJPGRpdiBjbGFzcz0idXNlcnN0YXQiPg0KCQkJCTxwPuacrOaWh+S7tuS4uiZuYnNwO3skdXNlcmluZm9fc2NyZWVuX25hbWV9Jm5ic3A75LqOJm5ic3A7eyRkYXRhaW5mb19iYWNrdXB0aW1lfSZuYnNwO+eahOmlreWQpnskZGF0YWluZm9fZGF0YXR5cGV95aSH5Lu9PC9wPg0KCQkJCTxwPuepuumXtElE77yaeyR1c2VyaW5mb19pZH0mbmJzcDsmbmJzcDvms6jlhozml7bpl7TvvJp7JHVzZXJpbmZvX3JlZ3RpbWV9PC9wPg0KCQkJCTxwPuWkh+S7veaXtua2iOaBr+aVsO+8mnskdXNlcmluZm9fc3RhdHVzfeadoSZuYnNwO+aUtuiXj+aVsO+8mnskdXNlcmluZm9fZmF2feadoSZuYnNwO+WFs+azqO+8mnskdXNlcmluZm9fZm995Lq6Jm5ic3A75YWz5rOo6ICF77yaeyR1c2VyaW5mb19mb2VyfeS6ujwvcD4NCgkJCTwvZGl2Pg0KCQk8L2Rpdj4=")
        s = s.Replace("{$userinfo_sidebar_fill_color}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/decoset").Attributes("sidefill").InnerText))
        s = s.Replace("{$userinfo_sidebar_border_color}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/decoset").Attributes("sideborder").InnerText))
        s = s.Replace("{$userinfo_text_color}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/decoset").Attributes("text").InnerText))
        s = s.Replace("{$userinfo_screen_name}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/profile").Attributes("uname").InnerText))
        s = s.Replace("{$datainfo_backuptime}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data").Attributes("backuptime").InnerText))
        ' Any type value other than the four known ones gets a generic "data" label.
        Select Case sDataType
            Case "status"
                s = s.Replace("{$datainfo_datatype}", "消息")
            Case "fav"
                s = s.Replace("{$datainfo_datatype}", "收藏")
            Case "pminbox"
                s = s.Replace("{$datainfo_datatype}", "私信收件箱")
            Case "pmoutbox"
                s = s.Replace("{$datainfo_datatype}", "私信发件箱")
            Case Else
                s = s.Replace("{$datainfo_datatype}", "数据")
        End Select

        s = s.Replace("{$userinfo_id}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/profile").Attributes("uid").InnerText))
        s = s.Replace("{$userinfo_regtime}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/created_at").InnerText))
        s = s.Replace("{$userinfo_status}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/statistics").Attributes("status").InnerText))
        s = s.Replace("{$userinfo_fav}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/statistics").Attributes("fav").InnerText))
        s = s.Replace("{$userinfo_fo}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/statistics").Attributes("fo").InnerText))
        s = s.Replace("{$userinfo_foer}", Net.WebUtility.HtmlEncode(x.SelectSingleNode("/data/baseuser/statistics").Attributes("foer").InnerText))
        ' The current user's avatar is saved under their uid. The profile block's image
        ' placeholder is filled with the same uid and a .jpg extension.
        doAF_SaveBase64(x.SelectSingleNode("/data/baseuser/avatar").InnerText, sOutputPath & "images\", x.SelectSingleNode("/data/baseuser/profile").Attributes("uid").InnerText & ".jpg")
        sb.Append(s)


        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds the body of one status: an optional image, the content, the time and source, and,
    ''' when bSimpleIRTInfo is True, inert reply and repost lines. The nested original boxes use
    ''' that mode, so they never link to further boxes.
    ''' </summary>
    Private Function doExportData_MakeHTMLOutput_StatusBody(xN_Root As XmlNode, sOutputPath As String, bSimpleIRTInfo As Boolean) As String
        Dim s As String
        Dim sb As New StringBuilder
        Dim xN As XmlNode = xN_Root.SelectSingleNode("attachimg")
        If Not xN Is Nothing Then
            '消息包含图片
            Dim sAttachimg As String = String.Empty
            Dim sAttachimgFileName As String = String.Empty
            ' An "@" data value means the large-file preprocessing already saved the image in the
            ' temp folder. It is copied into images\ only if it is not there already, since
            ' several statuses may share one file.
            If xN.Attributes("data").InnerText.StartsWith("@", StringComparison.Ordinal) Then
                '消息图片需要从文件夹中复制
                sAttachimgFileName = xN.Attributes("data").InnerText.Substring(1)
                If IO.File.Exists(Environment.CurrentDirectory & "\_export_img_\" & sAttachimgFileName) And Not IO.File.Exists(sOutputPath & "images\" & sAttachimgFileName) Then
                    IO.File.Copy(Environment.CurrentDirectory & "\_export_img_\" & sAttachimgFileName, sOutputPath & "images\" & sAttachimgFileName)
                End If
            Else
                '消息图片在数据里面，需要导出
                sAttachimgFileName = xN.Attributes("url").InnerText.Substring(xN.Attributes("url").InnerText.LastIndexOf("/") + 1)
                ' If the backup stored no image data, the download is attempted again now. If that
                ' also fails, the bundled placeholder image is saved under the original file name.
                If String.IsNullOrEmpty(xN.Attributes("data").InnerText) Then
                    sAttachimg = doAF_DownloadFileAsBase64(sFileDesc:="消息图片", sURL:=xN.Attributes("url").InnerText)
                    If String.IsNullOrEmpty(sAttachimg) Then sAttachimg = doAF_ReadResourceImageToBase64(My.Resources.pic_fail)
                Else
                    sAttachimg = xN.Attributes("data").InnerText
                End If
                ' The directory is passed without a trailing backslash. doAF_SaveBase64 adds one.
                doAF_SaveBase64(sAttachimg, sOutputPath & "images", sAttachimgFileName)
            End If

            s = doSYS_UnBase64Text("PHA+PGEgaWQ9InN0YXR1c3Bob3RvIiBjbGFzcz0iZmFuY3lib3giIGhyZWY9ImltYWdlcy97JHN0YXR1c19waG90b19maWxlbmFtZX0iPjxpbWcgc3JjPSJpbWFnZXMveyRzdGF0dXNfcGhvdG9fZmlsZW5hbWV9IiAvPjwvYT48L3A+")
            s = s.Replace("{$status_photo_filename}", Net.WebUtility.HtmlEncode(sAttachimgFileName))
            sb.Append(s)
        End If
        s = doSYS_UnBase64Text("PHA+eyRzdGF0dXNfY29udGVudH08L3A+")
        s = s.Replace("{$status_content}", Net.WebUtility.HtmlEncode(xN_Root.SelectSingleNode("content").InnerText))
        sb.Append(s)

        s = doSYS_UnBase64Text("PHAgY2xhc3M9InIgZm9udF9zIGdyYXkiPjxhIGhyZWY9ImphdmFzY3JpcHQ6dm9pZCgwKSIgY2xhc3M9InVsaW5lIj57JHN0YXR1c190aW1lfTwvYT4mbmJzcDvpgJrov4cmbmJzcDs8YSBocmVmPSJqYXZhc2NyaXB0OnZvaWQoMCkiIGNsYXNzPSJ1bGluZSI+eyRzdGF0dXNfc291cmNlfTwvYT4=")
        s = s.Replace("{$status_time}", Net.WebUtility.HtmlEncode(xN_Root.SelectSingleNode("created_at").InnerText))
        s = s.Replace("{$status_source}", Net.WebUtility.HtmlEncode(xN_Root.SelectSingleNode("source").InnerText))
        sb.Append(s)

        ' Used only for nested originals. Their trigger calls become void(0), so the nested lines
        ' do not try to open boxes that were never written.
        If bSimpleIRTInfo Then
            '输出回复他人或转发他人消息的简略信息
            xN = xN_Root.SelectSingleNode("in_reply_to")
            If Not xN Is Nothing Then
                s = doSYS_UnBase64Text("Jm5ic3A7eyRzdGF0dXNfaXJ0X3ByZWZpeH0mbmJzcDs8YSBocmVmPSJqYXZhc2NyaXB0OnRyaWdnZXJJUlRib3goeyRzdGF0dXNfaXJ0X3Jhd2lkfSkiIGNsYXNzPSJ1bGluZSI+eyRzdGF0dXNfaXJ0X3NjcmVlbl9uYW1lfTwvYT4mbmJzcDt7JHN0YXR1c19pcnRfc3VmZml4fTwvcD4=")
                s = s.Replace("{$status_irt_prefix}", "给")
                s = s.Replace("{$status_irt_screen_name}", Net.WebUtility.HtmlEncode(xN.Attributes("name").InnerText))
                s = s.Replace("{$status_irt_suffix}", "的回复")
                s = s.Replace("triggerIRTbox({$status_irt_rawid})", "void(0)")
                sb.Append(s)
            End If

            xN = xN_Root.SelectSingleNode("repost")
            If Not xN Is Nothing Then
                s = doSYS_UnBase64Text("Jm5ic3A7eyRzdGF0dXNfaXJ0X3ByZWZpeH0mbmJzcDs8YSBocmVmPSJqYXZhc2NyaXB0OnRyaWdnZXJJUlRib3goeyRzdGF0dXNfaXJ0X3Jhd2lkfSkiIGNsYXNzPSJ1bGluZSI+eyRzdGF0dXNfaXJ0X3NjcmVlbl9uYW1lfTwvYT4mbmJzcDt7JHN0YXR1c19pcnRfc3VmZml4fTwvcD4=")
                s = s.Replace("{$status_irt_prefix}", "转发自")
                s = s.Replace("{$status_irt_screen_name}", Net.WebUtility.HtmlEncode(xN.Attributes("name").InnerText))
                s = s.Replace("{$status_irt_suffix}", "")
                s = s.Replace("triggerIRTbox({$status_irt_rawid})", "void(0)")
                sb.Append(s)
            End If
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds the box for a downloaded original (reply or repost). It fills the box template with
    ''' the original's rawid, which is the same id the parent's reply line calls, and with the
    ''' sender's avatar file. It writes that avatar into images\, then appends the body in simple
    ''' mode and the closing markup.
    ''' </summary>
    Private Function doExportData_MakeHTMLOutput_IRTbox_Status(x As XmlDocument, xN_Root As XmlNode, sOutputPath As String) As String
        Dim s As String
        Dim sb As New StringBuilder
        Dim sSenderID As String = xN_Root.Attributes("sender").InnerText

        'Step#3.1.2 添加“回复信息框”
        s = doSYS_UnBase64Text("PGRpdiBjbGFzcz0iaXJ0Ym94IiBpZD0iaXJ0Ym94eyRzdGF0dXNfaXJ0X3Jhd2lkfSIgc3R5bGU9ImRpc3BsYXk6bm9uZTsiPg0KCQkJCTxkaXYgY2xhc3M9ImlydGJveF9hdmF0YXIiPjxpbWcgc3JjPSJpbWFnZXMveyRzdGF0dXNfaXJ0X3NlbmRlcl9hdmF0YXJ9IiB3aWR0aD0iNDgiIGhlaWdodD0iNDgiIC8+PC9kaXY+DQoJCQkJPGRpdiBjbGFzcz0iaXJ0Ym94X3N0YXR1cyI+")
        ' This rawid must equal the value the parent line inserted for {$status_irt_rawid}, since
        ' both are read from the same node's rawid attribute.
        s = s.Replace("{$status_irt_rawid}", xN_Root.Attributes("rawid").InnerText)
        s = s.Replace("{$status_irt_sender_avatar}", Net.WebUtility.HtmlEncode(sSenderID & ".jpg"))
        Dim xN_UInfo As XmlNode = x.SelectSingleNode("/data/users/user[@id='" & sSenderID & "']")
        If Not xN_UInfo Is Nothing Then
            If Not String.IsNullOrEmpty(xN_UInfo.Attributes("avatar_data").InnerText) Then
                doAF_SaveBase64(xN_UInfo.Attributes("avatar_data").InnerText, sOutputPath & "images\", sSenderID & ".jpg")
            Else
                '没有头像（一般是用户数据被保存时对方已取消关注所致，用一张空白图替代
                doAF_SaveBase64(doAF_ReadResourceImageToBase64(My.Resources.no_avatar), sOutputPath & "images\", sSenderID & ".jpg")
            End If
        Else
            '没有头像
            doAF_SaveBase64(doAF_ReadResourceImageToBase64(My.Resources.no_avatar), sOutputPath & "images\", sSenderID & ".jpg")
        End If
        sb.Append(s)
        sb.Append(doExportData_MakeHTMLOutput_StatusBody(xN_Root, sOutputPath, True))
        sb.Append(doSYS_UnBase64Text("PC9kaXY+PGRpdiBjbGFzcz0iY2xlYXIiPjwvZGl2PjwvZGl2Pg=="))
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Copies the bundled css, js and overlay image next to the HTML pages, reports where the files
    ''' are, and opens the folder in Explorer. The page header's head section references files
    ''' inside these css and js folders.
    ''' </summary>
    Private Sub doExportData_MakeHTMLOutput_Finishing(sOutputPath As String)
        'Step#4.导出CSS
        IO.Directory.CreateDirectory(sOutputPath & "css\")
        doAF_SaveBase64(doAF_ReadResourceImageToBase64(My.Resources.fancybox_overlay), sOutputPath & "css\", "fancybox_overlay.png") '导出fancybox专用蒙层
        IO.File.WriteAllText(sOutputPath & "css\jquery.fancybox.css", My.Resources.css_jquery_fancybox)
        IO.File.WriteAllText(sOutputPath & "css\style.css", My.Resources.css_status_style)

        'Step#5.导出JS
        IO.Directory.CreateDirectory(sOutputPath & "js\")
        IO.File.WriteAllText(sOutputPath & "js\jquery.fancybox.pack.js", My.Resources.js_jquery_fancybox_pack)
        IO.File.WriteAllText(sOutputPath & "js\jquery-1.11.1.min.js", My.Resources.js_jquery_1_11_1_min)
        IO.File.WriteAllText(sOutputPath & "js\js.js", My.Resources.js_js)

        'Step#6.完成
        MsgBox("备份完成！导出的数据存放在" & vbNewLine & sOutputPath & vbNewLine & "按确定打开该文件夹，打开p1.html或index.html即可查看。", MsgBoxStyle.Information, "完成")
        Process.Start("explorer.exe", """" & sOutputPath.Replace("\", IO.Path.DirectorySeparatorChar) & """")
    End Sub

    '下载URL并转换为Base64
    Private Function doAF_DownloadFileAsBase64(sFileDesc As String, sURL As String) As String
        ' Downloads sURL and returns it as Base64, trying up to three times. If attempt 1 fails
        ' and attempt 2 succeeds, Exit For leaves i at 2 and the data is returned. If all three
        ' fail, the loop finishes with i = 4 and an empty string is returned.
        Call doUpdateStatus("正在下载" & sFileDesc & " " & sURL & "...")
        Dim b() As Byte
        Dim sBase64 As String
        Dim wc As New Net.WebClient
        Dim i As Integer
        For i = 1 To 3
            Try
                b = wc.DownloadData(sURL)
                sBase64 = Convert.ToBase64String(b)
            Catch
                ' A failed attempt jumps past the Exit For to the end of the loop body, so the
                ' next iteration retries.
                GoTo l_exception
            End Try
            GoTo l_nextstep
l_exception:
            GoTo l_continue
l_nextstep:
            Exit For
l_continue:
        Next
        wc.Dispose()
        If i = 4 Then
            doUpdateStatus("下载失败") '尝试3次仍失败，放弃
            Return String.Empty
        End If
        Return sBase64
    End Function


    ''' <summary>
    ''' Decodes Base64 text and writes the bytes to sFileName inside sTargetFullDir. It adds a
    ''' trailing backslash and creates the folder when needed, so callers may pass the folder in
    ''' either form.
    ''' </summary>
    Private Sub doAF_SaveBase64(sBase64Str As String, sTargetFullDir As String, sFileName As String)
        If sTargetFullDir.Substring(sTargetFullDir.Length - 1, 1) <> "\" Then sTargetFullDir = sTargetFullDir & "\"
        If Not IO.Directory.Exists(sTargetFullDir) Then IO.Directory.CreateDirectory(sTargetFullDir)
        IO.File.WriteAllBytes(sTargetFullDir & sFileName, Convert.FromBase64String(sBase64Str))
    End Sub

    ''' <summary>
    ''' Encodes a bitmap resource as PNG Base64, so that placeholders and bundled images can go
    ''' through the same doAF_SaveBase64 path as downloaded data, even when the target name ends in
    ''' .jpg.
    ''' </summary>
    Private Function doAF_ReadResourceImageToBase64(bmpRes As Bitmap) As String
        Dim ms As New IO.MemoryStream
        bmpRes.Save(ms, Imaging.ImageFormat.Png)
        Dim sBase64 As String = Convert.ToBase64String(ms.ToArray)
        ms.Dispose()
        Return sBase64
    End Function

    ''' <summary>
    ''' Asks the user to choose a font style. Yes selects the larger font stack in the page header
    ''' and No the traditional smaller font.
    ''' </summary>
    Private Function doAF_ExportHTMLSelectFont() As Boolean
        If MsgBox("请选择使用的字体：" & vbNewLine & _
               "选择是(Y)，使用优化字体：冬青黑体/微软雅黑，字号稍大；" & vbNewLine & _
               "选择否(N)，使用传统字体：像素宋体，字号稍小。" & vbNewLine & _
               "如果您无法确定或不明白本问题的含义，请直接选择是(Y)。", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "导出字体选择") = MsgBoxResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the MD5 of the string plus a fixed suffix as 32 upper-case hex characters. The
    ''' large-file export uses it to make unique image file names from URLs.
    ''' </summary>
    Private Function doAF_CalculateStringMD5(s As String) As String
        'See from:https://msdn.microsoft.com/en-us/library/system.security.cryptography.md5(v=vs.110).aspx
        Dim oMD5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create

        Dim bHash() As Byte = oMD5.ComputeHash(Encoding.UTF8.GetBytes(s & "_Fanhe2HashedString"))

        Dim sb As New StringBuilder()
        Dim i As Integer
        ' Each byte becomes two hex digits with the X2 format, so the 16-byte hash gives 32
        ' characters.
        For i = 0 To bHash.Length - 1
            sb.Append(bHash(i).ToString("X2"))
        Next i

        Return sb.ToString()
    End Function
End Class
