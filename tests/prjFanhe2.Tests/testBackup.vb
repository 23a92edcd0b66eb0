' Back up (J7) and export (J8) through frmBackup, and the rules they rest on.
Module testBackup
    ''' <summary>
    ''' The My.Forms default instance is recreated after the previous one is disposed, so each
    ''' Backup call works on a fresh form.
    ''' </summary>
    Private ReadOnly Property Backupform As frmBackup
        Get
            Return Global.prjFanhe2.My.MyProject.Forms.frmBackup
        End Get
    End Property

    '从主窗口打开备份窗口，备份后关闭，返回备份文件名（没有备份时为空）及状态记录
    Public Function Backup(ByVal sOption As String, ByRef sLog As String, Optional ByVal iFrom As Integer = 0, Optional ByVal iTo As Integer = 0,
                           Optional ByVal bDownload As Boolean = True, Optional ByVal bTryClose As Boolean = False) As String
        MainForm.btnFunc_Backup.PerformClick()
        Dim f As frmBackup = Backupform
        Check(Not MainForm.Visible And f.Visible, "frmBackup replaces frmMain")
        CType(f.Controls.Find(sOption, True)(0), RadioButton).Checked = True
        If iFrom > 0 Then
            f.optRange_Page.Checked = True
            f.txtRange_To.Value = iTo
            f.txtRange_From.Value = iFrom
        End If
        f.optSettings_DownloadIRTOriginal.Checked = bDownload
        f.optSettings_DownloadRepostOriginal.Checked = bDownload
        f.btnDoWork.PerformClick()
        If bTryClose Then
            ' Waits for the private bIsWorking flag before trying to close. The refusal message
            ' box is answered by doAnswer, and the form must stay undisposed.
            WaitFor(Function() GetField(f, "bIsWorking"))
            f.Close()
            Check(LastMsg.Contains("备份进行中") And Not f.IsDisposed, "closing is refused while working")
        End If
        ' Waits up to 120 seconds for the last status line to show completion; the whole status
        ' list is returned through sLog.
        WaitFor(Function() f.lstStatus.Items(f.lstStatus.Items.Count - 1).ToString.EndsWith("操作完成"), 120)
        sLog = String.Join(vbLf, f.lstStatus.Items.Cast(Of String))
        ' Read before Close, which disposes the form.
        Dim sFile As String = GetField(f, "sLastOutputFN")
        f.Close()
        Check(f.IsDisposed And MainForm.Visible, "closing returns to frmMain")
        Return sFile
    End Function

    Public Function LoadXML(ByVal sFile As String) As XmlDocument
        Dim x As New XmlDocument
        x.Load(sFile)
        Return x
    End Function

    Public Function IDs(ByVal x As XmlDocument, ByVal sPath As String) As String
        ' Ids joined with commas in document order, so checks like "test,bob,alice" also test
        ' ordering.
        Return String.Join(",", x.SelectNodes(sPath).Cast(Of XmlNode).Select(Function(n) n.Attributes("id").Value))
    End Function

    Public Sub J07_Backup()
        Login("test", "123456")
        ' Backups are written under sSYS_AppPath.
        sSYS_AppPath = IO.Path.GetTempPath
        Dim sLog As String = ""
        ' The first backup also tries to close the form mid-work.
        Dim x As XmlDocument = LoadXML(Backup("optDataType_Status", sLog, bTryClose:=True))
        Check(x.SelectNodes("/data/statuses/status").Count = iCU_Status, "all statuses")
        Check(x.SelectSingleNode("//status[@id='t1']/in_reply_to_data[@id='a1']") IsNot Nothing And
              x.SelectSingleNode("//status[@id='t2']/repost_data[@id='b1']/attachimg").Attributes("data").Value <> "", "originals and their photos")
        ' Each user appears once, in this order, with avatar data embedded.
        Check(IDs(x, "/data/users/user") = "test,bob,alice" And x.SelectSingleNode("/data/users/user[@id='bob']").Attributes("avatar_data").Value <> "", "users once each, with avatars: " & IDs(x, "/data/users/user"))
        ' Markup characters and quotes must come back unchanged once XmlDocument decodes the
        ' entities.
        Check(x.SelectSingleNode("//repost_data[@id='b1']/content").InnerText = "Bob的第一条消息 <hello> & ""hi""" And
              x.SelectSingleNode("/data/users/user[@id='bob']").Attributes("name").Value = "Bob & ""Co""", "text and names as they are")
        Check(x.SelectSingleNode("/data/baseuser/profile").Attributes("uid").Value = "test" And x.SelectSingleNode("/data/baseuser/avatar").InnerText <> "", "the account")
        ' Page 1 only, with original downloads off: exactly 20 statuses and no reply or repost
        ' originals.
        x = LoadXML(Backup("optDataType_Status", sLog, 1, 1, False))
        Check(x.SelectNodes("//in_reply_to_data|//repost_data").Count = 0 And x.SelectNodes("//status").Count = 20, "without originals")
        x = LoadXML(Backup("optDataType_PM_Inbox", sLog))
        Check(IDs(x, "/data/dms/dm") = "3,1" And IDs(x, "/data/users/user") = "bob,alice", "PM inbox")
        x = LoadXML(Backup("optDataType_PM_Outbox", sLog))
        Check(IDs(x, "/data/dms/dm") = "4,2" And IDs(x, "//irt") = "3,1", "PM outbox with the messages replied to")
        x = LoadXML(Backup("optDataType_Fav", sLog))
        Check(IDs(x, "/data/statuses/status") = "b1,a1", "favourites")
        ' An account with no data gives no file name and an explanatory status line.
        Login("empty", "empty123")
        Check(Backup("optDataType_Status", sLog) = "" And sLog.Contains("没有可以备份的数据"), "nothing to back up")
        '等待额度时文件夹被删除：报告失败，而非完成
        Login("test", "123456", sServer:=sStubLimited)
        ' A unique folder via Ticks, ending in a slash like GetTempPath's result.
        sSYS_AppPath = IO.Path.Combine(IO.Path.GetTempPath, "gone" & Now.Ticks) & "/"
        IO.Directory.CreateDirectory(sSYS_AppPath)
        MainForm.btnFunc_Backup.PerformClick()
        Backupform.optSettings_DownloadIRTOriginal.Checked = True
        Backupform.btnDoWork.PerformClick()
        ' The limited server's allowance runs out and the form logs a line with the recovery time;
        ' deleting the folder during that wait must end in failure.
        WaitFor(Function() Backupform.lstStatus.Items.Cast(Of String).Any(Function(s) s.Contains("恢复时间")))
        IO.Directory.Delete(sSYS_AppPath, True)
        WaitFor(Function() LastMsg.Contains("备份失败"))
        Check(Backupform.lblOneLineStatus.Text = "操作失败", "failure reported: " & Backupform.lblOneLineStatus.Text)
        Backupform.Close()
        ' Restored so later tests write to the temp folder again.
        sSYS_AppPath = IO.Path.GetTempPath
    End Sub

    Public Sub J08_Export()
        Login("test", "123456")
        ' A separate instance from Backupform, so it has no last backup of its own; exports call
        ' the private doExportData with explicit paths, bypassing file dialogs.
        Dim f As New frmBackup, sLog As String = ""
        f.Show()
        f.mnuExport_ExportCurrent.PerformClick()
        Check(LastMsg.Contains("您尚未进行备份操作"), "no backup yet")
        Dim sFile As String = Backup("optDataType_Status", sLog)
        Dim sOut As String = IO.Path.Combine(IO.Path.GetTempPath, "export" & Now.Ticks)
        CallPrivate(f, "doExportData", enumBackupExportType.TXT, sFile, sOut & ".txt")
        Check(IO.File.ReadAllText(sOut & ".txt").Contains("测试用户（test）的饭否消息备份") And IO.File.ReadAllText(sOut & ".txt").Contains("带图片的消息"), "text")
        CallPrivate(f, "doExportData", enumBackupExportType.XML, sFile, sOut & ".xml")
        ' The XML export is the backup file's text unchanged.
        Check(IO.File.ReadAllText(sOut & ".xml") = IO.File.ReadAllText(sFile), "XML copy")
        CallPrivate(f, "doExportData", enumBackupExportType.JSON, sFile, sOut & ".json")
        Check(Newtonsoft.Json.Linq.JObject.Parse(IO.File.ReadAllText(sOut & ".json"))("data")("statuses")("status").Count = iCU_Status, "JSON")
        ' The HTML export creates one subfolder inside the target; GetDirectories(...)(0) picks
        ' it.
        CallPrivate(f, "doExportData", enumBackupExportType.HTML, sFile, sOut & "/")
        Dim sDir As String = IO.Directory.GetDirectories(sOut)(0) & "/"
        ' With the 100-per-page option on, this account's statuses fill p1.html and p2.html.
        For Each s In {"p1.html", "p2.html", "images/test.jpg", "images/_bg.jpg", "css/style.css", "css/jquery.fancybox.css", "css/fancybox_overlay.png",
                       "js/jquery-1.11.1.min.js", "js/jquery.fancybox.pack.js", "js/js.js"}
            Check(IO.File.Exists(sDir & s), "web export has " & s)
        Next
        Check(IO.File.ReadAllText(sDir & "js/js.js").Contains("function triggerIRTbox"), "the pages' own script")
        ' Unchecking it puts everything on a single index.html.
        f.chkExport_HTML_100perPage.Checked = False
        CallPrivate(f, "doExportData", enumBackupExportType.HTML, sFile, sOut & "1/")
        Check(IO.File.Exists(IO.Directory.GetDirectories(sOut & "1")(0) & "/index.html"), "one page")
        ' The text export is not XML, so loading it as a source must report an error.
        CallPrivate(f, "doExportData", enumBackupExportType.TXT, sOut & ".txt", sOut & "2.txt")
        Check(LastMsg.Contains("载入XML文件时发生错误"), "not a backup")
        f.Close()
    End Sub
End Module
