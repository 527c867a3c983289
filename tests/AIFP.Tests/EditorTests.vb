''' <summary>
''' The main window's flight-plan editor, driven the way a user drives it: text typed into the
''' boxes (Text, then LostFocus), clicks on the buttons, list boxes and check boxes.
''' </summary>
Public Class EditorTests

    ' Loads two aircraft, two airports (plus any given) and one 24-hour plan (or the given plans)
    ' through the program's own reload path.
    Private Shared Function Load(Optional ByVal sPlans As String = "AC#1,G-ABCD,100%,24Hr,IFR,08:00:00,09:15:00,240,F,101,EHAM,10:00:00,11:15:00,240,F,102,EGLL", _
                                 Optional ByVal sMoreAirports As String = "") As Global.AIFP.AIFP
        ' Every call writes the same three _t files into one fixed temp folder and overwrites what
        ' an earlier call left there, so each test starts from exactly the data it passes in.
        Dim f = Ui.MainForm()
        Dim d As String = Path.Combine(Path.GetTempPath(), "aifp_editor")
        Directory.CreateDirectory(d)
        File.WriteAllText(Path.Combine(d, "Aircraft_t.txt"), "AC#1,450,""Boeing 737-800 Test""" & vbCrLf & "AC#2,300,""Fokker 50 Test""" & vbCrLf)
        ' Extra airports go after the two fixed lines, so sMoreAirports must carry its own
        ' trailing line break, as the EDDF line in the shorter-plan test does.
        File.WriteAllText(Path.Combine(d, "Airports_t.txt"), "EGLL,N51* 28.65000',W000* 27.68000',82" & vbCrLf & "EHAM,N52* 18.50000',E004* 45.87000',-10" & vbCrLf & sMoreAirports)
        File.WriteAllText(Path.Combine(d, "Flightplans_t.txt"), sPlans & vbCrLf)
        ' A target version with a path keeps GetPreferredVersion from asking; no aircraft.cfg is read.
        f.sPath_FSX = d
        f.chkTarget_FSX.Checked = True
        f.bNoFSXcfg = True
        ' The path is given with backslashes, the form in which the program builds its paths; the
        ' second argument False loads the set in place of the current lists rather than appending
        ' it.
        f.GetDataFromFile(Path.Combine(d, "Flightplans_t.txt").Replace("/", "\"), False, "", "", True)
        Return f
    End Function

    ''' <summary>
    ''' Undoes what Load and the test left on the form (the open plan's legs, all loaded lists, the
    ''' target path and check box and the no-aircraft.cfg flag), so the next Load sees none of them.
    ''' </summary>
    Private Shared Sub Clean(ByVal f As Global.AIFP.AIFP)
        f.lbLegs.Items.Clear()
        Ui.ClearLists(f)
        f.sPath_FSX = ""
        f.chkTarget_FSX.Checked = False
        f.bNoFSXcfg = False
    End Sub

    Private Shared Sub Raise(ByVal c As Control, ByVal sOn As String, ByVal e As EventArgs)
        ' Calls Control's protected On... method by reflection, so the form's own handlers for
        ' that event run as if the user had acted, without the window being shown or taking focus.
        GetType(Control).GetMethod(sOn, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {e})
    End Sub

    Private Shared Sub TypeIn(ByVal tb As TextBox, ByVal s As String)
        ' Assigning Text clears Modified, so it is set back to True afterwards; LostFocus is where
        ' the form reads the typed value, as when the user tabs out of the box.
        tb.Text = s
        tb.Modified = True
        Raise(tb, "OnLostFocus", EventArgs.Empty)
    End Sub

    Private Shared Sub ClickOn(ByVal c As Control)
        ' A single left-button click at (5, 5) in the control's own coordinates.
        Raise(c, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    Private Shared Sub DoubleClickOn(ByVal lb As ListBox, ByVal n As Integer)
        ' Clearing first makes n the only selected item, even in a list box that allows several
        ' selections, so the double-click acts on that row alone.
        lb.ClearSelected()
        lb.SelectedIndex = n
        Raise(lb, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
    End Sub

    Private Shared Sub TypeLeg(ByVal f As Global.AIFP.AIFP, ByVal sFN As String, ByVal sOrig As String, ByVal sDep As String, ByVal sDest As String, ByVal sAlt As String)
        TypeIn(f.tbFN, sFN)
        ' Passing Nothing for the origin keeps the origin the editor filled in itself, such as the
        ' previous leg's destination after Add Leg or Insert.
        If sOrig IsNot Nothing Then TypeIn(f.tbOrig, sOrig)
        TypeIn(f.tbDepTime, sDep)
        TypeIn(f.tbDest, sDest)
        TypeIn(f.tbAlt, sAlt)
    End Sub

    ' Start New FP, the Fokker from the aircraft box, registration, level, repeat, IFR and FN call sign.
    Private Shared Sub StartNewPlan(ByVal f As Global.AIFP.AIFP, ByVal rbRepeat As RadioButton)
        f.btnFPNew.PerformClick()
        ' Index 1 is the second aircraft in the file, AC#2, the Fokker, which is why the new
        ' plan's line starts with AC#2.
        f.cbAC.SelectedIndex = 1
        TypeIn(f.tbTailNumber, "PH-ABC")
        TypeIn(f.tbLevel, "100")
        ' Each radio button is both checked and clicked, so handlers on CheckedChanged and on
        ' MouseClick both run; rbF is only checked.
        rbRepeat.Checked = True
        ClickOn(rbRepeat)
        f.rbIFR.Checked = True
        ClickOn(f.rbIFR)
        f.rbF.Checked = True
    End Sub

    <Fact>
    Public Sub NewPlanTypedInGoesIntoPlanListWithArrivalTimes()
        Ui.Run(Sub()
                   Dim f = Load()
                   Try
                       StartNewPlan(f, f.rb24Hr)
                       TypeLeg(f, "301", "EGLL", "07:30", "EHAM", "200")
                       ' The ETA is filled as soon as the boxes lose focus: the leg from EGLL at
                       ' 07:30 to EHAM arrives at 08:40, 1 h 10 min later, and the return leg at
                       ' 10:00 gives 11:10 the same way.
                       Assert.Equal("08:40", f.tbETA.Text)
                       f.btnLegSave.PerformClick()
                       f.btnLegAdd.PerformClick()
                       TypeLeg(f, "302", Nothing, "10:00", "EGLL", "200")
                       f.btnLegSave.PerformClick()
                       ' Add FP puts the plan into the list as a new entry beside the loaded one
                       ' instead of replacing it, hence two plans with the new one at index 1.
                       f.btnFPAdd.PerformClick()
                       Assert.Equal(2, f.lbFP.Items.Count)
                       Dim s As String = f.lbFP.Items(1).ToString
                       Assert.Contains("AC#2,PH-ABC,100%,24Hr,IFR,", s)
                       ' The pattern checks the order within the line: departure, arrival, flight
                       ' number and destination of the first leg, then the same for the second.
                       Assert.Matches("07:30.*08:40.*301,EHAM.*10:00.*11:10.*302,EGLL", s)
                   Finally
                       Clean(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickedPlanOpensInLegEditor()
        Ui.Run(Sub()
                   Dim f = Load()
                   Try
                       ' Opening the plan fills the leg list with both legs and the leg boxes with
                       ' the first leg; times show as hours and minutes without the file's
                       ' seconds, airports as ICAO code with a city in brackets.
                       DoubleClickOn(f.lbFP, 0)
                       Assert.Equal(2, f.lbLegs.Items.Count)
                       Assert.Equal("G-ABCD", f.tbTailNumber.Text)
                       Assert.Equal("EHAM (Amsterdam)", f.tbDest.Text)
                       Assert.Equal("08:00", f.tbDepTime.Text)
                   Finally
                       Clean(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub EditedLegUpdatesPlanInList()
        Ui.Run(Sub()
                   Dim f = Load()
                   Try
                       DoubleClickOn(f.lbFP, 0)
                       DoubleClickOn(f.lbLegs, 1)
                       Assert.Equal("102", f.tbFN.Text)
                       TypeIn(f.tbFN, "202")
                       f.btnLegSave.PerformClick()
                       ' Save FP writes the edited plan back over the one it was opened from, so
                       ' the list still holds a single plan.
                       f.btnFPSave.PerformClick()
                       Assert.Equal(1, f.lbFP.Items.Count)
                       Assert.Contains(",202,EGLL", f.lbFP.Items(0).ToString)
                   Finally
                       Clean(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub EditedPlanIsSavedBesideAShorterPlanOfTheSameAircraft()
        Ui.Run(Sub()
                   ' Two plans of AC#1, a three-leg morning plan via EDDF and a two-leg afternoon
                   ' plan; EDDF is passed as an extra airport so its leg can be loaded.
                   Dim f = Load("AC#1,G-ABCD,100%,24Hr,IFR,07:00:00,08:15:00,240,F,101,EHAM,09:00:00,10:15:00,240,F,102,EDDF,11:00:00,12:30:00,240,F,103,EGLL" & vbCrLf & _
                                "AC#1,G-ABCD,100%,24Hr,IFR,14:00:00,15:15:00,240,F,201,EHAM,16:00:00,17:15:00,240,F,202,EGLL", _
                                "EDDF,N50* 02.00000',E008* 34.25000',111" & vbCrLf)
                   Try
                       ' The three-leg plan is first in the list, so index 0 below opens it and
                       ' its second leg is flight 102 to EDDF.
                       Assert.Contains(",103,EGLL", f.lbFP.Items(0).ToString)
                       DoubleClickOn(f.lbFP, 0)
                       DoubleClickOn(f.lbLegs, 1)
                       TypeIn(f.tbFN, "302")
                       f.btnLegSave.PerformClick()
                       f.btnFPSave.PerformClick()
                       ' Both plans are still there after the save, and the edited one keeps index
                       ' 0 instead of being merged with or replaced by the shorter plan.
                       Assert.Equal(2, f.lbFP.Items.Count)
                       Assert.Contains(",302,EDDF", f.lbFP.Items(0).ToString)
                   Finally
                       Clean(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub InsertedTouchAndGoLegIsSavedBeforeSelectedLeg()
        Ui.Run(Sub()
                   Dim f = Load()
                   Try
                       DoubleClickOn(f.lbFP, 0)
                       f.lbLegs.ClearSelected()
                       ' With leg 1 selected, Insert opens a new leg in front of it, so the count
                       ' goes from two to three and the new leg's origin comes from the first
                       ' leg's destination.
                       f.lbLegs.SelectedIndex = 1
                       f.btnLegInsert.PerformClick()
                       Assert.Equal(3, f.lbLegs.Items.Count)
                       Assert.Equal("EHAM (Amsterdam)", f.tbOrig.Text)
                       ' A touch-and-go leg from EHAM back to EHAM, departing 09:30 with its own
                       ' ETA of 09:50 typed in, ending before the next leg's 10:00 departure.
                       f.chkTNG.Checked = True
                       TypeIn(f.tbUserETA, "09:50")
                       TypeLeg(f, "303", Nothing, "09:30", "EHAM", "30")
                       f.btnLegSave.PerformClick()
                       Dim lg = CType(f.lbLegs.Items(1), Global.AIFP.LGListItem)
                       Assert.True(lg.TNG)
                       Assert.Equal(303, lg.FN)
                       ' The former second leg is now at index 2 and keeps its departure; DepTime
                       ' holds minutes after midnight, so 10:00 reads 600.
                       Assert.Equal(10 * 60, CType(f.lbLegs.Items(2), Global.AIFP.LGListItem).DepTime)
                   Finally
                       Clean(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub WeeklyLegSavedOncePerTickedDayAndDayBoxSelectsIt()
        Ui.Run(Sub()
                   Dim f = Load()
                   Try
                       StartNewPlan(f, f.rbWeek)
                       ' Raising Click on a check box toggles it and runs its Click handlers, so
                       ' Monday and Tuesday are ticked as by the user.
                       Raise(f.chkMon, "OnClick", EventArgs.Empty)
                       Raise(f.chkTue, "OnClick", EventArgs.Empty)
                       TypeLeg(f, "401", "EGLL", "07:30", "EHAM", "200")
                       f.btnLegSave.PerformClick()
                       ' One leg is saved per ticked day: DOW(1) is set on the first copy and
                       ' DOW(2) on the second, matching Monday and Tuesday.
                       Assert.Equal(2, f.lbLegs.Items.Count)
                       Assert.True(CType(f.lbLegs.Items(0), Global.AIFP.LGListItem).DOW(1))
                       Assert.True(CType(f.lbLegs.Items(1), Global.AIFP.LGListItem).DOW(2))
                       DoubleClickOn(f.lbLegs, 1)
                       ' Opening the Tuesday copy shows only its own day, so Monday is unticked;
                       ' ticking Monday then selects the Monday copy in the leg list.
                       Assert.False(f.chkMon.Checked)
                       Raise(f.chkMon, "OnClick", EventArgs.Empty)
                       Assert.True(f.lbLegs.GetSelected(0))
                   Finally
                       Clean(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ConsolidatedWeeklyPlanTakesLastLegOriginFromEarlierLeg()
        Ui.Run(Sub()
                   ' A weekly plan with day/time values, first leg on day 1 and second on day 3,
                   ' under a //FSXDAYS=FALSE header line.
                   Dim f = Load("//FSXDAYS=FALSE" & vbCrLf & "AC#1,G-ABCD,100%,Week,IFR,1/08:00:00,1/09:15:00,240,F,101,EHAM,3/10:00:00,3/11:15:00,240,F,102,EGLL")
                   Try
                       f.chkConsolidate.Checked = True
                       DoubleClickOn(f.lbFP, 0)
                       DoubleClickOn(f.lbLegs, 1)
                       ' With consolidation on, the second leg's origin is taken from the
                       ' destination of the leg before it, here EHAM.
                       Assert.Equal("EHAM (Amsterdam)", f.tbOrig.Text)
                   Finally
                       f.chkConsolidate.Checked = False
                       Clean(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AirportSearchPopupFillsTheBox()
        Ui.Run(Sub()
                   Dim f = Load()
                   Try
                       DoubleClickOn(f.lbFP, 0)
                       ' Only Text is set, with no LostFocus: the airport search list opens from
                       ' the text change alone when the box holds a code ending in a question
                       ' mark.
                       f.tbDest.Text = "EG?"
                       Assert.True(f.lbCity.Visible)
                       Assert.Equal(3, f.lbCity.Items.Count)
                       Assert.StartsWith("EGLL/LHR - Heathrow", f.lbCity.Items(1).ToString)
                       f.lbCity.SelectedIndex = 1
                       ' Double-clicking a search result copies that airport into the box and
                       ' hides the list again.
                       Raise(f.lbCity, "OnDoubleClick", EventArgs.Empty)
                       Assert.False(f.lbCity.Visible)
                       Assert.StartsWith("EGLL", f.tbDest.Text)
                   Finally
                       Clean(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub TimeDisplayControlsRedisplayTheLists()
        Ui.Run(Sub()
                   Dim f = Load()
                   Try
                       DoubleClickOn(f.lbFP, 0)
                       f.chkLocalTime.Checked = True
                       Assert.Contains("EHAM (Amsterdam) - [UTC+1]", f.lbAP.Items.Cast(Of Object).Select(Function(o) o.ToString))
                       Assert.Equal("09:57", f.tbETA.Text)
                       ' With summer time chosen, the first leg's 08:00 departure now shows as
                       ' 09:00.
                       f.rbSumTime.Checked = True
                       Assert.Equal("09:00", f.tbDepTime.Text)
                       f.chkLocalTime.Checked = False
                       f.cbTimeZone.SelectedIndex = f.cbTimeZone.FindString("Hong Kong")
                       ' With local time off, times follow the chosen zone: Hong Kong is eight
                       ' hours ahead of UTC, so 08:00 shows as 16:00.
                       Assert.Equal("16:00", f.tbDepTime.Text)
                       ' IATA codes replace ICAO codes both in the leg boxes and in the airport
                       ' list.
                       f.chkUseIATA.Checked = True
                       Assert.Equal("LHR (London)", f.tbOrig.Text)
                       Assert.Equal(New String() {"AMS (Amsterdam)", "LHR (London)"}, f.lbAP.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray)
                       f.rbTitle.Checked = True
                       Assert.StartsWith("Boeing 737-800 Test (AC#1", f.cbAC.Text)
                   Finally
                       ' Every display option changed above is set back, so later tests see codes,
                       ' reference numbers, standard time and UTC again.
                       f.chkUseIATA.Checked = False
                       f.rbRefNo.Checked = True
                       f.rbStdTime.Checked = True
                       f.cbTimeZone.SelectedIndex = f.cbTimeZone.FindString("[UTC]")
                       Clean(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub EmptyFlightNumberKeepsSaveEditsOff()
        Ui.Run(Sub()
                   Dim f = Load()
                   Try
                       DoubleClickOn(f.lbFP, 0)
                       Assert.True(f.btnLegSave.Enabled)
                       ' Clearing the flight number turns Save Leg off, although it was on for the
                       ' opened leg.
                       TypeIn(f.tbFN, "")
                       Assert.False(f.btnLegSave.Enabled)
                   Finally
                       Clean(f)
                   End Try
               End Sub)
    End Sub

End Class
