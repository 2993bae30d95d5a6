<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives MainPanel as a user would, in a temporary folder laid out as the program expects: the
''' working folder is stock\run, the stock data stands in stock\, custom copies and the saved ICAO
''' changes at the top.
''' </summary>
Public Class MainPanelTests
    Implements IDisposable

    Private Const LOWW As String = "Austria|Wien|Wien|Schwechat|48.11|16.57|183M|LOWW|x"
    Private Const LIRF As String = "Italy|Lazio|Roma|Fiumicino|41.8|12.25|5M|LIRF|x"

    Private ReadOnly sRoot As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly sOldDir As String = Environment.CurrentDirectory
    Private ReadOnly frm As New MainPanel
    ' Each message box answered, as its buttons and the answer: "Yes/No:Yes"
    Private ReadOnly listAnswered As New List(Of String)
    Private ReadOnly queueAnswers As New Queue(Of String)
    Private WithEvents tmrAnswer As New Timer With {.Interval = 50}

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(sRoot, "stock", "run"))
        Environment.CurrentDirectory = Path.Combine(sRoot, "stock", "run")
        frm.Show()
        tmrAnswer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrAnswer.Dispose()
        frm.Dispose()
        Environment.CurrentDirectory = sOldDir
        Directory.Delete(sRoot, True)
    End Sub

    Private Sub WriteStock(ByVal sSim As String, ParamArray sLines() As String)
        File.WriteAllLines(Path.Combine(sRoot, "stock", "StockAirportList_" & sSim & ".dat"), sLines)
    End Sub

    ' Answers the modal message box showing with the next answer queued
    Private Sub tmrAnswer_Tick(sender As Object, e As EventArgs) Handles tmrAnswer.Tick
        Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
        If box Is Nothing Then Return
        Dim sAnswer As String = If(queueAnswers.Count > 0, queueAnswers.Dequeue(), "none")
        Dim buttons = box.Controls.OfType(Of Button).ToList()
        listAnswered.Add(String.Join("/", buttons.Select(Function(b) b.Text.Replace("&", ""))) & ":" & sAnswer)
        Dim btn As Button = buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = sAnswer)
        If btn Is Nothing Then box.Close() Else btn.PerformClick()
    End Sub

    ' One column of each row, or with none the whole row
    Private Shared Function Rows(ByVal lv As ListView, Optional ByVal nCol As Integer = -1) As String()
        Return lv.Items.Cast(Of ListViewItem).Select(Function(it) If(nCol < 0,
            String.Join(" ", it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)).Trim(),
            it.SubItems(nCol).Text)).ToArray()
    End Function

    <Fact>
    Public Sub ComparesTheUpgradeAndSavesTheICAOChanges()
        WriteStock("FS9", LOWW, "France|IDF|Paris|Orly|48.72|2.38|89M|XORY|x", "Spain|Madrid|Madrid|Barajas|40.47|-3.56|610M|XMAD|x")
        WriteStock("FSX", LOWW, "Spain|Madrid|Madrid|Barajas|40.47|-3.56|610M|LEMD|x",
                   "France|Ile-de-France|Paris|Orly|48.7233|2.3794|89M|LFPO|x", LIRF)
        WriteStock("PV5", LOWW, "Greece|Attica|Athens|Venizelos|37.94|23.94|94M|LGAV|x")

        frm.rbBase_FS9.Checked = True
        queueAnswers.Enqueue("Yes")
        queueAnswers.Enqueue("OK")
        frm.rbUpgrade_FSX.Checked = True

        ' XMAD is matched by name as the base's last group, XORY by distance from another region;
        ' LIRF is new after the base has run out.
        Assert.Equal({"XMAD LEMD", "XORY LFPO 0.2"}, Rows(frm.lvICAO_Changed))
        Assert.Equal({"LFPO", "LIRF"}, Rows(frm.lvNew, 4))
        Assert.Equal({"XORY"}, Rows(frm.lvGone, 4))
        Assert.Equal({"New ICAO (2)", "New (2)", "Deleted (1)"}, {frm.lblICAO_Changed.Text, frm.lblNew.Text, frm.lblGone.Text})
        Assert.Equal({"XMAD|LEMD", "XORY|LFPO"}, File.ReadAllLines(Path.Combine(sRoot, "ICAO_Changes_FS9-FSX.txt")))

        ' A second choice lists its own comparison alone; the base airports left after the upgrade
        ' runs out are deleted.
        queueAnswers.Enqueue("No")
        frm.rbUpgrade_PV5.Checked = True
        Assert.Equal({"LGAV"}, Rows(frm.lvNew, 4))
        Assert.Equal({"XORY", "XMAD"}, Rows(frm.lvGone, 4))
        Assert.Equal({5, 5}, {frm.lvNew.Columns.Count, frm.lvGone.Columns.Count})
        Assert.Equal({"Yes/No:Yes", "OK:OK", "Yes/No:No"}, listAnswered)
    End Sub

    <Fact>
    Public Sub OffersTheUpgradesThatTheBaseAllowsAndACustomCopy()
        WriteStock("FS9", LOWW)
        WriteStock("FSX", LOWW)
        File.WriteAllLines(Path.Combine(sRoot, "StockAirportList_FS9.dat"), {LOWW, LIRF})

        Assert.Equal({False, False}, {frm.rbUpgrade_FSX.Enabled, frm.rbUpgrade_PV5.Enabled})
        frm.rbBase_FSX.Checked = True
        Assert.Equal({False, True}, {frm.rbUpgrade_FSX.Enabled, frm.rbUpgrade_PV5.Enabled})

        queueAnswers.Enqueue("Yes")
        frm.rbBase_FS9.Checked = True
        Assert.Equal({True, True}, {frm.rbUpgrade_FSX.Enabled, frm.rbUpgrade_PV5.Enabled})
        queueAnswers.Enqueue("No")
        frm.rbUpgrade_FSX.Checked = True
        Assert.Equal({"LIRF"}, Rows(frm.lvGone, 4))

        frm.rbBase_FSX.Checked = True
        queueAnswers.Enqueue("Cancel")
        frm.rbBase_FS9.Checked = True
        Assert.False(frm.rbBase_FS9.Checked)
        Assert.Equal({"Yes/No/Cancel:Yes", "Yes/No:No", "Yes/No/Cancel:Cancel"}, listAnswered)
    End Sub

    <Fact>
    Public Sub ALineWithoutSeparatorEndsInTheErrorMessage()
        WriteStock("FS9", LOWW, "no separator")
        WriteStock("FSX", LOWW, LIRF)

        frm.rbBase_FS9.Checked = True
        queueAnswers.Enqueue("OK")
        frm.rbUpgrade_FSX.Checked = True

        Assert.Equal({"OK:OK"}, listAnswered)
        Assert.Equal(0, frm.lvICAO_Changed.Items.Count + frm.lvNew.Items.Count + frm.lvGone.Items.Count + frm.lvDiff.Items.Count)
    End Sub

End Class
