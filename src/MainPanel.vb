''' <summary>
''' Windows form that compares two stock airport data files, a base and an upgrade, and sorts the
''' differences into four list views: ICAO changes, new, deleted and updated airports. Picking a
''' base sets sBase and sPath_Base and clears the upgrade choice. Picking an upgrade sets sUpgrade
''' and sPath_Upgrade and then runs Extract, and EnableControls keeps the upgrade buttons disabled
''' until a base is checked. Extract pairs airports by identical lines, ICAO, location, name and
''' distance, then classifies the rest through toLV, which fills the form-level row lists and change
''' counters. At the end it offers to write the ICAO change pairs to a text file, and
''' SectorFromPosition supports toLV by mapping a position to a packed sector number.
''' </summary>
Public Class MainPanel

    ''' <summary>
    ''' Zero-based field positions in a '|'-separated airport line: Country, Region, City, Name,
    ''' Lat, Lon, Elev, ICAO. Extract reads the ICAO field by this index after Split.
    ''' </summary>
    Private Const APLIST_COUNTRY As Integer = 0
    Private Const APLIST_REGION As Integer = 1
    Private Const APLIST_CITY As Integer = 2
    Private Const APLIST_NAME As Integer = 3
    Private Const APLIST_LAT As Integer = 4
    Private Const APLIST_LON As Integer = 5
    Private Const APLIST_ELEV As Integer = 6
    Private Const APLIST_ICAO As Integer = 7
    Private Const APLIST_SIZE_BASE As Integer = 8
    ''' <summary>
    ''' File name prefix; a tag of FS9, FSX or PV5 and '.dat' are appended to it, giving for example
    ''' StockAirportList_FSX.dat.
    ''' </summary>
    Private Const NAME_STOCK As String = "StockAirportList_"

    ''' <summary>
    ''' Row lists filled by toLV and then shown in lvDiff, lvNew and lvGone; each row is
    ''' tab-separated, with the '|'-joined location and name first.
    ''' </summary>
    Private listDiff As New List(Of String)
    Private listNew As New List(Of String)
    Private listGone As New List(Of String)
    Private listSame As New List(Of String)
    ''' <summary>
    ''' Counts of updated airports by kind of difference (position, name, sector); Extract resets
    ''' them before the merge walk, toLV raises them, and lblDiff shows them.
    ''' </summary>
    Private nPosn As Integer
    Private nName As Integer
    Private nSector As Integer
    Private nFile As Integer

    ''' <summary>
    ''' Tags for the chosen base and upgrade data and the relative paths of their files; the radio
    ''' button handlers set them, and Extract reads them, also to name the output file.
    ''' </summary>
    Private sBase As String
    Private sUpgrade As String
    Private sPath_Base As String
    Private sPath_Upgrade As String


    Private Sub Main_Panel_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = "AI Flight Planner - Compare Stock Data Files - Version 1.0"

        ' With no base button checked yet, both upgrade buttons start disabled.
        EnableControls()

    End Sub


    ''' <summary>
    ''' Lets only an upgrade newer than the base be picked: FSX needs an FS9 base, PV5 accepts
    ''' either base, and with no base checked neither upgrade is enabled.
    ''' </summary>
    Private Sub EnableControls()

        rbUpgrade_FSX.Enabled = rbBase_FS9.Checked
        rbUpgrade_PV5.Enabled = rbBase_FS9.Checked Or rbBase_FSX.Checked

    End Sub


    ''' <summary>
    ''' Runs for both the check and the uncheck of each base button; only the newly checked one does
    ''' any work.
    ''' </summary>
    Private Sub rbBase_CheckedChanged(sender As Object, e As EventArgs) Handles rbBase_FS9.CheckedChanged, rbBase_FSX.CheckedChanged

        If CType(sender, RadioButton).Checked Then
            If sender Is rbBase_FS9 Then
                sBase = "FS9"
            Else
                sBase = "FSX"
            End If

            ' The default path is one folder up, for example ..\StockAirportList_FS9.dat; the
            ' existence test looks one more folder up for a custom copy.
            sPath_Base = "..\" & NAME_STOCK & sBase & ".dat"
            Dim rslt As MsgBoxResult
            If FileExists("..\" & sPath_Base, False) Then
                ' Yes switches to the custom copy, No keeps the default path, and Cancel unchecks
                ' this button and leaves the base unset.
                rslt = MsgBox("Custom stock data for " & sBase & " exists in the AIFP folder.  Use it?", MsgBoxStyle.YesNoCancel)
                If rslt = MsgBoxResult.Cancel Then
                    CType(sender, RadioButton).Checked = False
                    EnableControls()
                    Exit Sub
                End If
                If rslt = MsgBoxResult.Yes Then
                    sPath_Base = "..\" & sPath_Base
                End If
            End If

            ' Clearing both upgrade buttons means Extract runs again only when an upgrade is
            ' picked afresh, against this new base.
            rbUpgrade_FSX.Checked = False
            rbUpgrade_PV5.Checked = False  'so the checkedChanged is forced

            EnableControls()

        End If

    End Sub


    ''' <summary>
    ''' Same path choice as the base handler, for the upgrade file; a checked upgrade starts the
    ''' whole comparison.
    ''' </summary>
    Private Sub rbUpgrade_CheckedChanged(sender As Object, e As EventArgs) Handles rbUpgrade_PV5.CheckedChanged, rbUpgrade_FSX.CheckedChanged

        If CType(sender, RadioButton).Checked Then
            If sender Is rbUpgrade_FSX Then
                sUpgrade = "FSX"
            Else
                sUpgrade = "PV5"
            End If

            sPath_Upgrade = "..\" & NAME_STOCK & sUpgrade & ".dat"
            Dim rslt As MsgBoxResult
            If FileExists("..\" & sPath_Upgrade, False) Then
                rslt = MsgBox("Custom stock data for " & sUpgrade & " exists in the AIFP folder.  Use it?", MsgBoxStyle.YesNoCancel)
                If rslt = MsgBoxResult.Cancel Then
                    ' Unchecking re-enters this handler with Checked false, which does nothing, so
                    ' Extract is skipped.
                    CType(sender, RadioButton).Checked = False
                    Exit Sub
                End If
                If rslt = MsgBoxResult.Yes Then
                    sPath_Upgrade = "..\" & sPath_Upgrade
                End If
            End If

            Extract()
        End If

    End Sub

    ''' <summary>
    ''' Runs the comparison in stages: drop lines identical in both files, drop pairs sharing an
    ''' ICAO, pair the rest by location and name, classify what is left by a walk over both lists,
    ''' then pair new with deleted airports and cancel mirrored ICAO changes. Any exception closes
    ''' the progress bar and is reported through ExMessage.
    ''' </summary>
    Private Sub Extract()

        Dim listBase As New List(Of String)
        Dim listUp As New List(Of String)
        Dim listICAO_Chgd As New List(Of String)

        ' apListNew and apListGone collect the airports the walk classed as new and deleted, for
        ' the last pairing stage.
        Dim apListBase As New List(Of Airport)
        Dim apListUp As New List(Of Airport)
        Dim apListNew As New List(Of Airport)
        Dim apListGone As New List(Of Airport)


        NewProgressBar_1(1, "Loading stock data", "GetAirportList", ProgressBarStyle.Marquee, True)

        Try
            lvICAO_Changed.Items.Clear()
            lvNew.Items.Clear()
            ' Clear on lvGone and lvDiff also drops their columns, while lvICAO_Changed and lvNew
            ' only lose their items.
            lvGone.Clear()
            lvDiff.Clear()
            listNew.Clear()
            listGone.Clear()
            listDiff.Clear()
            lblICAO_Changed.Text = "New ICAO"
            lblNew.Text = "New"
            lblGone.Text = "Deleted"
            lblDiff.Text = "Updated"

            ' Skipped when a file yields no lines; the later stages then run on empty lists and
            ' the views load empty.
            If ReadTextFile_List(sPath_Upgrade, listUp, False) > 0 Then
                For i As Integer = 0 To listUp.Count - 1
                    ' Drops the last '|' field of every line, so lines that differ only there
                    ' count as identical; a line without '|' makes Substring throw, which ends in
                    ' the Catch below.
                    listUp(i) = listUp(i).Substring(0, listUp(i).LastIndexOf("|"))
                Next
                If ReadTextFile_List(sPath_Base, listBase, False) > 0 Then
                    For i As Integer = 0 To listBase.Count - 1
                        listBase(i) = listBase(i).Substring(0, listBase(i).LastIndexOf("|"))
                    Next

                    UpdateProgressBar_1(-1, -1, "Comparing stock airport data")

                    'Need to remove list duplicates because the are causing BinarySearch() issues
                    For ndx As Integer = listUp.Count - 1 To 0 Step -1
                        ' Walking listUp from the end keeps unvisited indexes valid after
                        ' RemoveAt. The search assumes listBase is already sorted as read, since
                        ' it is not sorted first, and each match removes one base copy, so
                        ' repeated lines pair off one for one.
                        Dim nMatch As Integer = listBase.BinarySearch(listUp(ndx))
                        If nMatch >= 0 Then
                            listUp.RemoveAt(ndx)
                            listBase.RemoveAt(nMatch)
                        End If
                    Next

                    For i As Integer = 0 To listUp.Count - 1
                        ' Builds an Airport from line i of the list; DoEvents keeps the form
                        ' responsive during long loads.
                        apListUp.Add(New Airport(listUp, i))
                        Application.DoEvents()
                    Next
                    ' Sorted with the same ICAO comparer that the BinarySearch below uses, as that
                    ' search requires.
                    apListUp.Sort(New Compare_AirportICAO)

                    For i As Integer = 0 To listBase.Count - 1
                        apListBase.Add(New Airport(listBase, i))
                        Application.DoEvents()
                    Next
                    apListBase.Sort(New Compare_AirportICAO)

                    ' Removes base and upgrade airports that share an ICAO, at most one pair per
                    ' base entry, searching with a probe Airport built from the ICAO alone.
                    For ndx As Integer = apListBase.Count - 1 To 0 Step -1
                        Dim nNew As Integer = apListUp.BinarySearch(New Airport(apListBase(ndx).ICAO), New Compare_AirportICAO)
                        If nNew >= 0 Then
                            apListUp.RemoveAt(nNew)
                            apListBase.RemoveAt(ndx)
                        End If
                    Next

                    'Re-load 'listBase' with the trimmed data in the current sorted order
                    listBase.Clear()
                    ' Relies on Airport.ToString giving the Country|Region|City|Name|...|ICAO
                    ' layout, since the prefix search and the Split by APLIST_ICAO below read it;
                    ' sorting with the default comparer matches the BinarySearch that follows.
                    For Each ap As Airport In apListBase
                        listBase.Add(ap.ToString)
                    Next
                    listBase.Sort()

                    Dim sAP_new As String
                    ' The index is undone after a removal (nUpNdx -= 1), so the item that shifts
                    ' into this slot is tested next.
                    Dim nUpNdx As Integer = 0
                    While nUpNdx < apListUp.Count
                        sAP_new = apListUp(nUpNdx).Country & "|" & apListUp(nUpNdx).Region & "|" & apListUp(nUpNdx).City & "|"
                        ' The location prefix rarely equals a whole line, so BinarySearch usually
                        ' returns the complement of the insertion point, where the first line
                        ' sorting after the prefix sits. Example: prefix 'AA|BB|CC|' returning -4
                        ' checks index 3 and takes it if it starts with the prefix.
                        Dim old As Integer = listBase.BinarySearch(sAP_new)
                        If old < 0 AndAlso -old - 1 < listBase.Count AndAlso listBase(-old - 1).StartsWith(sAP_new) Then
                            old = -old - 1
                        End If
                        If old >= 0 Then
                            'Positive results mean there is at least one match ICAO same as 'apListUp(nUpNdx).ICAO'
                            Dim old_ok As Integer = -1
                            ' Scans the consecutive lines sharing this location. A same-ICAO line
                            ' is taken only if its name also matches. A different-ICAO line is
                            ' taken if its name matches ignoring case, or becomes a candidate if
                            ' its scaled distance is under 1, and a second such candidate cancels
                            ' both.
                            While old < listBase.Count AndAlso listBase(old).StartsWith(sAP_new)
                                Dim ap = New Airport(listBase, old)
                                If apListUp(nUpNdx).ICAO = ap.ICAO Then
                                    'Are they really the same airport?  A match [Country|Region|City|Name]
                                    If listBase(old).StartsWith(sAP_new & apListUp(nUpNdx).Name & "|") Then
                                        'It should happen that this the first match, but it may not be
                                        old_ok = old
                                        Exit While
                                    End If
                                Else
                                    'Sort doesn't mean much, just look for likely names
                                    If ap.Name.Equals(apListUp(nUpNdx).Name, StringComparison.OrdinalIgnoreCase) Then
                                        old_ok = old
                                        Exit While
                                    End If
                                    'See if there are likely candidates, based on location
                                    If CoarseDistance_Deg2M(apListUp(nUpNdx).Lat, apListUp(nUpNdx).Lon, ap.Lat, ap.Lon) * 0.0005399055165346063 < 1 Then
                                        If old_ok >= 0 Then
                                            'More than one candidate by location, so none is certain
                                            old_ok = -1
                                            Exit While
                                        End If
                                        old_ok = old
                                    End If
                                End If
                                old += 1
                            End While
                            ' A pairing is logged as 'old(tab)new' only when the codes differ, but
                            ' both entries are removed either way, so neither reaches the walk
                            ' below.
                            If old_ok >= 0 Then
                                'We have a likely match, save the ICAO change
                                Dim sAP_ICAO_old As String = Split(listBase(old_ok), "|")(APLIST_ICAO)
                                If Not apListUp(nUpNdx).ICAO.Equals(sAP_ICAO_old) Then
                                    listICAO_Chgd.Add(sAP_ICAO_old & vbTab & apListUp(nUpNdx).ICAO)
                                End If
                                apListUp.RemoveAt(nUpNdx)
                                nUpNdx -= 1
                                listBase.RemoveAt(old_ok)
                            End If
                        End If
                        nUpNdx += 1
                    End While

                    ' Reset here so the totals in lblDiff count only this run's toLV calls.
                    nName = 0
                    nPosn = 0
                    nSector = 0
                    nFile = 0

                    Dim nBase As Integer = 0
                    Dim nUp As Integer = 0
                    apListBase.Clear()
                    ' Rebuilt from the leftover lines, so apListBase now follows listBase's string
                    ' order rather than the earlier ICAO sort.
                    For i As Integer = 0 To listBase.Count - 1
                        apListBase.Add(New Airport(listBase, i))
                        Application.DoEvents()
                    Next
                    ' Both lists are walked together in ICAO order until both have run out, and
                    ' nUp advances on every pass.
                    While nUp < apListUp.Count Or nBase < apListBase.Count
                        ' Equal ICAOs at both cursors go to toLV for a field-by-field comparison;
                        ' toLV adds a row only if something differs.
                        If nUp < apListUp.Count AndAlso nBase < apListBase.Count AndAlso apListUp(nUp).ICAO.Equals(apListBase(nBase).ICAO) Then
                            toLV(listDiff, apListUp(nUp), apListBase(nBase))
                            nUp += 1
                            nBase += 1
                        Else
                            Dim n As Integer
                            ' Otherwise the base cursor's ICAO is searched through the whole
                            ' upgrade list. A VB For loop that ends without Exit For leaves n at
                            ' -1, which is the not-found test below.
                            If nBase < apListBase.Count Then
                                For n = apListUp.Count - 1 To 0 Step -1
                                    If apListUp(n).ICAO.Equals(apListBase(nBase).ICAO) Then
                                        Exit For
                                    End If
                                Next
                                If n >= 0 Then
                                    'FSX version has a different order, neither new nor deleted
                                    If n > nUp Then
                                        toLV(listDiff, apListUp(n), apListBase(nBase))
                                    End If
                                    nBase += 1
                                Else
                                    'Has been deleted from FSX version
                                    toLV(listGone, apListBase(nBase))
                                    ' Also kept in apListGone for the pairing stage after the
                                    ' walk.
                                    apListGone.Add(apListBase(nBase))
                                    nBase += 1
                                End If
                            End If

                            ' The upgrade cursor's ICAO is new only if no base entry at all has
                            ' it; if some base entry does, nothing is recorded for it here.
                            If nUp < apListUp.Count Then
                                'See if the upgrade version has a new entry
                                For n = apListBase.Count - 1 To 0 Step -1
                                    If apListUp(nUp).ICAO.Equals(apListBase(n).ICAO) Then
                                        Exit For
                                    End If
                                Next
                                If n < 0 Then
                                    'It is a new entry in the upgrade file
                                    toLV(listNew, apListUp(nUp))
                                    apListNew.Add(apListUp(nUp))
                                End If
                            End If
                        End If

                        nUp += 1
                        Application.DoEvents()
                    End While
                End If
            End If

            Dim sLocation As String
            Dim nClosest As Integer
            Dim dist As Double
            Dim minDist As Double
            Dim x As Integer
            ' Pairs each new airport with a deleted one: first by identical Country|Region|City
            ' ignoring case, otherwise by the nearest deleted airport whose scaled distance is
            ' under 2.
            For n As Integer = apListNew.Count - 1 To 0 Step -1

                'Now look for ICAO changes or updates to some really old entries
                sLocation = apListNew(n).Country & "|" & apListNew(n).Region & "|" & apListNew(n).City
                For x = apListGone.Count - 1 To 0 Step -1
                    If sLocation.Equals(apListGone(x).Country & "|" & apListGone(x).Region & "|" & apListGone(x).City, StringComparison.OrdinalIgnoreCase) Then
                        Exit For
                    End If
                    Application.DoEvents()
                Next
                If x >= 0 Then
                    'Same airport, both have the same ICAO, just different lat/lon/elev
                    nClosest = x
                    ' -1 marks a location match, so its row shows '-1.0' as the distance.
                    minDist = -1
                Else
                    'If an identical ICAO is not found, search for a known ICAO change
                    minDist = Double.MaxValue
                    nClosest = -1
                    For x = apListGone.Count - 1 To 0 Step -1
                        dist = CoarseDistance_Deg2M(apListGone(x).Lat, apListGone(x).Lon, apListNew(n).Lat, apListNew(n).Lon) * 0.0005399055165346063
                        If dist < 2 Then
                            ' Strict less-than keeps the first nearest airport found, scanning
                            ' from the end of apListGone.
                            If dist < minDist Then
                                minDist = dist
                                nClosest = x
                            End If
                        End If
                        Application.DoEvents()
                    Next
                End If
                If nClosest >= 0 Then   'Confirm it's not already been added
                    ' Skipped if this deleted ICAO is already the source of a logged change; only
                    ' a newly logged pair removes the deleted airport from further matching.
                    For x = listICAO_Chgd.Count - 1 To 0 Step -1
                        If listICAO_Chgd(x).StartsWith(apListGone(nClosest).ICAO & vbTab) Then
                            Exit For
                        End If
                    Next
                    If x < 0 Then
                        'Wasn't found, so add it to the ICAO changes list
                        listICAO_Chgd.Add(apListGone(nClosest).ICAO & vbTab & apListNew(n).ICAO & vbTab & minDist.ToString("0.0"))
                        apListGone.RemoveAt(nClosest)
                    End If
                End If
            Next
            ' Sorted so that the BinarySearch in the next loop works.
            listICAO_Chgd.Sort()

            'Want to make a list with from To and distance
            'Eliminate the duplicates for reverse paths
            x = 0
            ' Cancels mirrored pairs: for 'A(tab)B' it looks for a line starting 'B(tab)A' and
            ' removes both. Example: ['AAAA(tab)BBBB', 'BBBB(tab)AAAA'] at x = 0 finds index 1,
            ' removes 1 then 0, and leaves an empty list.
            While x < listICAO_Chgd.Count
                Dim sParts() As String = Split(listICAO_Chgd(x), vbTab)
                Dim sTempl As String = sParts(1) & vbTab & sParts(0)
                Dim ref As Integer = listICAO_Chgd.BinarySearch(sTempl)
                If ref < 0 And -ref < listICAO_Chgd.Count Then
                    If listICAO_Chgd(-ref - 1).StartsWith(sTempl) Then
                        ref = -ref - 1
                    End If
                End If
                If ref >= 0 Then
                    'The Binary search is unpredictable.  It may return the forward path, not the reverse
                    If ref > x Then
                        ' Removing the higher index first keeps the lower one valid. In the other
                        ' branch x drops by one because an earlier entry went, and x is never
                        ' advanced after a removal, since the next entry slides into place.
                        listICAO_Chgd.RemoveAt(ref)
                        listICAO_Chgd.RemoveAt(x)
                    Else
                        listICAO_Chgd.RemoveAt(x)
                        listICAO_Chgd.RemoveAt(ref)
                        x -= 1
                    End If
                Else
                    x += 1
                End If
            End While

            UpdateProgressBar_1(-1, -1, "Loading Listviews")

            ' The third column shows the distance field; pairs logged in the first pairing stage
            ' have no third field.
            LoadListView(lvICAO_Changed, {"From", "To", ""}, listICAO_Chgd, New Integer() {}, New Boolean() {})
            Application.DoEvents()
            lblICAO_Changed.Text = "New ICAO (" & lvICAO_Changed.Items.Count & ")"

            LoadListView(lvNew, {"Airport", "Lat", "Lon", "Elev", "ICAO"}, listNew, New Integer() {}, New Boolean() {})
            Application.DoEvents()
            lblNew.Text = "New (" & lvNew.Items.Count & ")"

            LoadListView(lvGone, {"Airport", "Lat", "Lon", "Elev", "ICAO"}, listGone, New Integer() {}, New Boolean() {})
            lblGone.Text = "Deleted (" & lvGone.Items.Count & ")"

            LoadListView(lvDiff, {"Airport", "Lat", "Lon", "Elev", "ICAO", "Difference"}, listDiff, New Integer() {}, New Boolean() {})
            Application.DoEvents()

            ' Shows the toLV counters; one airport can be counted under more than one kind.
            lblDiff.Text = "Updated (" & lvDiff.Items.Count & ")      Name: " & nName.ToString & "  Posn: " & nPosn.ToString & "  Sector: " & nSector.ToString

            'Now center label for the updated listview
            lblDiff.Location = New System.Drawing.Point((ClientSize.Width - lblDiff.Width) \ 2, lblDiff.Location.Y)


            'Now that all lists are loaded and sorted, convert all tabs back to | separators
            For n As Integer = 0 To listICAO_Chgd.Count - 1
                ' Keeps only the first two fields, so the saved file holds 'from|to' without the
                ' distance shown in the view.
                Dim sParts() As String = Split(listICAO_Chgd(n), vbTab)
                listICAO_Chgd(n) = sParts(0) & "|" & sParts(1)
            Next

            'Lists are now loaded, and data is sorted, ready for output
            CloseProgressBar_1()

            ' Example: base FS9 and upgrade FSX write ..\..\ICAO_Changes_FS9-FSX.txt; the success
            ' message appears only when WriteTextFile_List returns True.
            If MsgBox("Do you wish to update the ICAO changes between " & sBase & " and " & sUpgrade & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                If WriteTextFile_List("..\..\ICAO_Changes_" & sBase & "-" & sUpgrade & ".txt", listICAO_Chgd, False) Then
                    MsgBox("ICAO changes saved to AIFP folder")
                End If
            End If

        Catch ex As Exception
            ' Closes the progress bar first so it is not left open while the error is shown.
            CloseProgressBar_1()
            ExMessage("", "", ex.Message, True)
        End Try

    End Sub


    ''' <summary>
    ''' Converts degrees to radians, turns latitude into a row index counted from the north pole and
    ''' longitude into a column index counted from -180, then packs the row into the high 16 bits
    ''' and the column into the low 16. Example: latitude 90 and longitude -180 both give 0, so the
    ''' result is 0.
    ''' </summary>
    Private Function SectorFromPosition(ByRef nLat As Double, ByRef nLon As Double) As UInt32

        Dim sctrLat As UInt32 = CUInt(Math.Truncate((Math.PI / 2 - nLat * (Math.PI / 180)) * 81.48733086305042))
        Dim sctrLon As UInt16 = CUShort(Math.Truncate((Math.PI + nLon * (Math.PI / 180)) * 61.11549814728781))

        Return (sctrLat << 16) + sctrLon

    End Function

    ''' <summary>
    ''' Formats an airport as 'Country|Region|City|Name' followed by tab-separated Lat, Lon, Elev
    ''' and ICAO. With one airport the row is always added. With two, the first (upgrade) airport is
    ''' compared against the second (base) one, and a row with a Difference column is added only if
    ''' names, position or sector differ.
    ''' </summary>
    Private Sub toLV(ByRef list As List(Of String), apPV5 As Airport, Optional apFSX As Airport = Nothing)

        Dim s As String = apPV5.Country & "|" & apPV5.Region & "|" & apPV5.City & "|" & apPV5.Name & vbTab &
                                apPV5.Lat & vbTab & apPV5.Lon & vbTab & apPV5.Elev & vbTab & apPV5.ICAO

        If apFSX IsNot Nothing Then
            Dim sVariance As String = ""

            If Not (apPV5.Country.Equals(apFSX.Country) And apPV5.Region.Equals(apFSX.Region) And
                        apPV5.City.Equals(apFSX.City) And apPV5.Name.Equals(apFSX.Name)) Then
                sVariance = "/Name"
                nName += 1
            End If

            If Not (apPV5.Lat.Equals(apFSX.Lat) And apPV5.Lon.Equals(apFSX.Lon) And apPV5.Elev.Equals(apFSX.Elev)) Then
                sVariance &= "/Posn"
                nPosn += 1
            End If

            ' A position change also counts under Sector only when it crosses into another sector
            ' cell.
            If SectorFromPosition(apPV5.Lat, apPV5.Lon) <> SectorFromPosition(apFSX.Lat, apFSX.Lon) Then
                sVariance &= "/Sector"
                nSector += 1
            End If

            ' Example: same names and a new position in the same sector give '/Posn', trimmed to
            ' 'Posn'; all three kinds give 'Name/Posn/Sector'.
            If sVariance <> "" Then
                sVariance = sVariance.Substring(1) 'trim leading slash
                s &= vbTab & sVariance
                list.Add(s)
            End If
        Else
            list.Add(s)
        End If

    End Sub


End Class
