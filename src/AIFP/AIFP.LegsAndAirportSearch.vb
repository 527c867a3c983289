Option Strict On

Imports System.Math
Imports System.ComponentModel
Imports System.Collections.Generic

Namespace AIFP
Partial Public Class AIFP
	Inherits System.Windows.Forms.Form
	
	Public Const APLIST_SIZE As Integer = 11
	
	Friend WithEvents lbLegs As System.Windows.Forms.ListBox
	Friend WithEvents tbFN As System.Windows.Forms.TextBox
	Friend WithEvents tbAlt As System.Windows.Forms.TextBox
	Friend WithEvents tbDepTime As System.Windows.Forms.TextBox
	Friend WithEvents tbDest As System.Windows.Forms.TextBox
	Friend WithEvents tbOrig As System.Windows.Forms.TextBox

#Region "Leg Data from user entry"

	Private Sub tbAirports_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbOrig.LostFocus, tbDest.LostFocus
		Dim sDes As String
		Dim nIndex_AP As Integer
		Dim nIndex_APL As Integer
		Dim sICAO As String
		Dim aplist() As String
		
		Dim sNew As String
		Dim tb As TextBox = DirectCast(sender, TextBox)
		Dim sAP As String = tb.Text.Trim()
		' (Note ICAO/IATA tables can contain nulls and other trash, but we need these elements only to screen all input.)
		If (bParsingLeg = False AndAlso sAP <> "" AndAlso (sAP.IndexOf("?") = -1)) Then
			' Check list for what the user typed -- unless it's a partial (a ? found)
			nIndex_APL = GetListIndexByDes_AP(sAP)	' Next search list for user input.  This list is usable if the entry was found.
			If (nIndex_APL = -1) Then
				nIndex_AP = GetAirportIndexByDes(sAP)	' If it's not in list, doesn't mean it's not in AL
				If (nIndex_AP = -1) Then 					' If it's not in the list and not in AL, search for the IATA/ICAO equivalent
					If (bUseIATA) Then
						nIndex_AP = GetAirportIndexByICAO(sAP)		' Searching in IATA mode... 
						If (nIndex_AP <> -1) Then
							aplist = GetAirportDataByIndex(nIndex_AP)
							' Converts the ICAO in field 9 into the designator used in IATA mode.
							sAP = GetAirportDesByICAO(aplist(9),False)
						End If
					Else
						nIndex_AP = GetAirportIndexByIATA(sAP)	' This will be a save, since sDes will be "" if not in bUseIATA
						If (nIndex_AP <> -1) Then
							aplist = GetAirportDataByIndex(nIndex_AP)
							sAP = GetAirportDataByIndex(nIndex_AP)(9)
						End If
					End If
				End If
			Else
				nIndex_AP = GetAirportIndexByICAO(GetListItemByIndex_AP(nIndex_APL).ICAO)
			End If

			If (nIndex_AP = -1) Then
				' Airport isn't in AL at all.  Ask the user if he wishes to enter a record.
				sDes = """" & sAP & """ is not in AirportList.dat, but must be for you to enter it into a flightplan ."
				sICAO = GetAirportICAO(sAP)
				' BinarySearch requires listAirports_Temp to be sorted with AsciiCompare.
				If (listAirports_Temp.BinarySearch(GetAirportICAO(sAP), New AsciiCompare()) >= 0) Then
					sDes &= "Positional information from an earlier operation is available, but may not be reliable. The Airport Editor will be opened to allow you to confirm it."
				Else
					sICAO = sAP
					sDes &= "Do you wish to enter it now?"
				End If
				If (MsgBox(sDes, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok) Then
					OpenAirportEditor(sICAO)
				Else
					sAP = ""
				End If
			End If
			
			If (sAP <> "") Then
				sNew = ValidateAirport(sAP, False, True, False)
				If (sNew = "") Then
					tb.Text = ""
				End If
			Else
				sNew = ""
			End If

			' ValidateAirport returning "*" or "" keeps focus in the box instead of using the
			' text.
			If (sNew = "*" Or sNew = "") Then
				BeginInvoke(New MethodInvoker(Sub() tb.Focus()))
			Else
				tb.Text = sNew
				' Only the origin of the first leg is recorded.
				If (sender Is tbOrig AndAlso lbLegs.SelectedIndex = 0) Then
				' Set the globabl for the very first airport in the list,
				' for later use in saving the list, and returning the user to where he started.
					sStartsAtAirport_ICAO = GetAirportICAO(tbOrig.Text)
				End If
				If (TimeZoneKnownByDes_AP(sNew)) Then
					GetLegDistanceAndETA(True) 											' In this case, you whether or not local time is chosen
				Else
					If (nIndex_APL = -1 AndAlso chkLocalTime.Checked) Then				' Airports at the extremes (like Freedonia) aren't going to work.  Assume these have no time zone.
						MsgBox("No timezone information is available for this airport.  Unknown airports or those for which the time zone is unavailable will be handled as if local time is UTC.")
					End If
					If (GetAirportIndexByDes(sNew) <> -1) Then
						GetLegDistanceAndETA(Not chkLocalTime.Checked)
					End If
				End If
				If (sender Is tbDest AndAlso tbOrig.Text = "") Then					' PATCH for Release 2.0.  It should never happen, but it did....
					MsgBox("Distance, duration andalso ETA cannot be calculated until starting airport is specified.")
				End If
			End If

			EnableLegSaveButton()

		End If

	End Sub
	
	Private Sub tbAlt_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbAlt.LostFocus

		Dim msg As String
		If (tbAlt.Text <> "") Then
			msg = ValidateAltitude(CInt(Val(tbAlt.Text)))
			If (msg <> "") Then
				MsgBox(msg)
			End If
		End If
	End Sub
	
	Private Sub tbFN_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbFN.LostFocus
		Dim msg As String = tbFN.Text
		
		If (msg <> "") Then
			msg = ValidateFN(msg)
			If (msg <> "") Then
				MsgBox(msg)
				BeginInvoke(New MethodInvoker(Sub() tbFN.Focus()))
			End If
		End If
	End Sub
	
	Private Sub rbATC_CheckChanged(sender As Object, e As EventArgs) Handles rbF.CheckedChanged, rbR.CheckedChanged
		EnableLegSaveButton()
	End Sub

#End Region
#Region "Leg Calculations/Formatting"

	Private Sub GetLegDistanceAndETA(ByVal fETA As Boolean)

		Dim nRepeat As Integer = GetRepeatFromChk()
		
		Dim bHasUTCOffset As Boolean
		Dim nUTCOffset_Std As Integer
		Dim nUTCOffset_Sum As Integer
		
		GetUTCOffsetsByDes_AP(tbOrig.Text, bHasUTCOffset, nUTCOffset_Std, nUTCOffset_Sum)
		' Origin offsets are fetched before this line because the departure time is entered for
		' the origin airport. They are overwritten further down by the destination offsets.
		Dim nDepTime As Integer = NormalizeTime(AdjustForTimeZone_Time(Utilities.TimeValue(tbDepTime.Text, nRepeat), True, nUTCOffset_Std, nUTCOffset_Sum), nRepeat)
		
		Dim leg As DDE = CalcDDE(GetAirportICAO(tbOrig.Text), GetAirportICAO(tbDest.Text), GetSelectedCruiseSpeed_AC(), nDepTime)
		If (leg.Dist = 0) Then
			tbDist.Text = ""
			lblDist.Enabled = False
		Else
			tbDist.Text = CStr(leg.Dist)
			lblDist.Enabled = True
		End If
		If (leg.Duration = 0) Then
			lblDuration.Enabled = False
			tbDuration.Text = ""
		Else
			lblDuration.Enabled = True
			' Worked example: 97 minutes shows as "1:37".
			tbDuration.Text = CStr(leg.Duration \ 60) & ":" & Format(leg.Duration Mod 60, "00")
		End If
		
		' The ByRef variables are reused for the destination, so the ETA below is formatted with
		' the destination's offsets.
		GetUTCOffsetsByDes_AP(tbDest.Text, bHasUTCOffset, nUTCOffset_Std, nUTCOffset_Sum)
		
		' ETA stays 0 when departure time is negative, or when distance or cruise speed is zero.
		If (fETA AndAlso leg.ETA <> 0) Then
			tbETA.Text = FormatTime(nDepTime, leg.Duration, nUTCOffset_Std, nUTCOffset_Sum, GetRepeatFromChk(), False)
		Else					' Can't use it for any leg other than the first.  Or, knowledge of time zones is lacking
			tbETA.Text = ""
		End If
		lblETA.Enabled = (tbETA.Text <> "")		' Never show greyed out ETA

		' Both sides are in minutes.
		If (nRepeat > 0 AndAlso leg.Duration >= CDbl(nRepeat / 2)) Then
			MsgBox("The duration of this flight exceeds half the selected repeat period. A return flight is not possible within the selected period.")
		End If

	End Sub
	
	Friend Function CalcDDE(ByVal sICAO_Orig As String, _
								   ByVal sICAO_Dest As String, _
								   ByVal nCruise As Integer, _
								   ByVal nDepTime As Integer _
									 ) As DDE
		Dim ddeResult As New AIFP.DDE()
 
		Dim nDist As Double
		Dim bearing As Double
		Dim nLat_Orig As Double
		Dim nLon_Orig As Double
		Dim nLat_Dest As Double
		Dim nLon_Dest As Double
		
		If (sICAO_Orig <> "" AndAlso sICAO_Dest <> "" _
				 AndAlso GetAPPosData(sICAO_Orig, nLat_Orig, nLon_Orig) AndAlso GetAPPosData(sICAO_Dest, nLat_Dest, nLon_Dest) _
				) Then
			GreatCircle(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest, nDist, bearing, False)
			' CInt rounds to whole units. A result of 0 leaves Duration and ETA at 0, and callers
			' read 0 as not computed.
			ddeResult.Dist = CInt(nDist * 3437.618199055711)
			If (ddeResult.Dist > 0 AndAlso nCruise > 0) Then
				ddeResult.Duration = LegDuration(ddeResult.Dist, nCruise, IsShortHaul(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest))
				If (nDepTime >= 0) Then
					ddeResult.ETA = nDepTime + ddeResult.Duration
				End If
			End If
		End If
		
		Return ddeResult

	End Function
	
	Private Function DistanceBetweenAirports(ByVal sICAO_Orig As String, _
											                   ByVal sICAO_Dest As String _
																		 ) As Integer

		Dim nDist As Double
		Dim nLat_Orig As Double
		Dim nLon_Orig As Double
		Dim nLat_Dest As Double
		Dim nLon_Dest As Double
		Dim bearing As Double

		If (GetAPPosData(sICAO_Orig, nLat_Orig, nLon_Orig) AndAlso GetAPPosData(sICAO_Dest, nLat_Dest, nLon_Dest)) Then
			GreatCircle(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest, nDist, bearing, False)
			' 3437.7467707849396 is 10800/π, the number of arc minutes in a radian, so a central
			' angle in radians becomes nautical miles. Returns -1 when either position is unknown,
			' because 0 is a valid distance.
			Return CInt(nDist * 3437.7467707849396)
		End If

		Return -1
	
	End Function

	Public Function GetAPPosData(ByVal sAP As String, ByRef nLat As Double, ByRef nLon As Double) As Boolean
		Dim lip As APListItem = GetListItemByICAO_AP(sAP)
		If (lip IsNot Nothing AndAlso lip.PositionKnown) Then
			nLat = lip.Latitude
			nLon = lip.Longitude
			Return True
		End If
		Return False
	End Function

	Private Function DDMMmmToRadians(ByVal sPos As String) As Double
	' Expects Pos in Format DDMMmm
	' For Lat, first digit is North/South
	' For Lon, it is East/West
		Dim nResult As Double = 0.0
		Dim sPosx As String
		Dim n As Integer
		
		If (sPos IsNot Nothing) Then
			sPos = sPos.Trim()
			' Shorter or Nothing input returns 0 radians, which cannot be told apart from a real
			' zero position.
			If (sPos.Length >= 3) Then			' 3 places minimum
				sPosx = sPos.Substring(1)
				' Val skips the leading hemisphere letter and stops at the "*", so only whole
				' degrees are read here.
				nResult = Val(sPos.Substring(1))
				n = sPos.IndexOf("*")	' Can get value after the "*" only if at least 1 char follows
				If (n >= 0) Then
					' The appended space keeps Substring valid when "*" is the last character.
					' Worked example: "S33*52" gives -(33 + 52/60) = -33.867 degrees.
					nResult += (Val((sPos & " ").Substring(n + 1)) / 60)
				End If
				If (sPos(0) = "S" Or sPos(0) = "W") Then
					nResult = -nResult
				End If
			End If
		End If
		' Multiplies by π/180 to turn degrees into radians.
		Return nResult * 0.017453292519943295
	End Function
	
	Private Function IsShortHaul(ByVal nLat_Orig As Double, _
																								ByVal nLon_Orig As Double, _
																								ByVal nLat_Dest As Double, _
																								ByVal nLon_Dest As Double _
																																) As Boolean
		Dim nSector_Orig As Integer
		Dim nSector_Dest As Integer
		Dim dh As Integer
		Dim dv As Integer

		nSector_Orig = CInt(SectorFromPosition(nLat_Orig, nLon_Orig))
		nSector_Dest = CInt(SectorFromPosition(nLat_Dest, nLon_Dest))
		' The low 16 bits and the upper bits of each sector value are compared separately.
		dh = Abs((nSector_Dest And &HFFFF) - (nSector_Orig And &HFFFF))
		dv = Abs((nSector_Dest >> 16) - (nSector_Orig >> 16))
		' Differences of 383 or 255 also count as neighbouring, so sectors at opposite ends of
		' each index range are treated as adjacent.
		If (((dh <= 1 Or dh >= 383)) AndAlso (dv <= 1 Or dv >= 255)) Then
			Return True
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Returns minutes. Worked example: 500 units at cruise 451 gives 450 after rounding, not short
	''' haul, so 500/450*60 + 30 = 96.7, returned as 97.
	''' </summary>
	Private Function LegDuration(ByVal nDist As Integer, _
										  								 ByVal nCruise As Integer, _
												  							 ByVal fShortHaul As Boolean _
									  										 ) As Integer
		Dim nDuration As Double
		Dim nDist_Climb As Double
		
		' Integer division rounds odd speeds down, so 451 becomes 450.
		nCruise = CInt(nCruise \ 2) * 2			' Make sure there is no altitude rounding...we want the speed even.
																										' Climb & descent times are speed dependent.
																										' If we shave the speed, these calculations may be off a few seconds.
		If (fShortHaul) Then
		' Wish to account for the fact that short flights don't have opportunity to gain much alt.
			nDist_Climb = 0.1 * nCruise
			' Worked example at cruise 450: climb distance is 45. A 30-unit leg gives 45/450*40 +
			' 15 = 19 minutes. A 100-unit leg gives (100-45)/450*60 + 25 = 32.3, returned as 32.
			If (nDist_Climb > CDbl(nDist)) Then	' Reduce the time to climb to the alt appropriate to the length of the flight. (CRAZYLINE)
				nDuration = nDist_Climb / CDbl(nCruise) * 40 + 15
			Else
				nDuration = CDbl(nDist - nDist_Climb) / CDbl(nCruise) * 60 + 10 + 15
			End If
		Else 			' Use time and speed to get distance and average for turnpoint speed decay
			nDuration = CDbl(nDist) / CDbl(nCruise) * 60 + 15 + 15
		End If

		Return CInt(nDuration)
		
	End Function

#End Region
#Region "Leg Listbox"

	Private Sub OnDrawItem_Legs(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbLegs.DrawItem

		Dim lg As New LGListItem()
		Dim rect As Rectangle
		Dim sItem As String
		Dim nRepeat As Integer
		Dim bDayDeparture(6) As Boolean
		Dim gr As Graphics
		Dim fnt As Font
		Dim br As SolidBrush
		Dim bDay As Boolean
		Dim nLeft As Integer
		Dim nTop As Integer
		Dim nX As Integer
		Dim nY As Integer

		If (e.Index >= 0 And e.Index < lbLegs.Items.Count) Then
			rect = e.Bounds
			nLeft = rect.X
			nTop = rect.Y
			gr = e.Graphics
			fnt = e.Font
			If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
				e.Graphics.FillRectangle(SystemBrushes.Highlight, rect)
				br = New SolidBrush(Color.FromName("White"))
			Else
				e.Graphics.FillRectangle(SystemBrushes.Window, rect)
				br = New SolidBrush(Color.FromName("Black"))
			End If

			nRepeat = GetRepeatFromChk()
			' A repeat of zero or less is drawn as a one-day period.
			If (nRepeat <= 0) Then
				nRepeat = MINS_DAY
			End If
			bDay = (rbWeek.Checked AndAlso Not bConsolidate)
			
			lg = DirectCast(lbLegs.Items.Item(e.Index), LGListItem)

			' A listitem consists of airport info, timing, FN and alt info.
			' The listbox itself will be from 25 to 30 characters wide.
			sItem = CStr(e.Index + 1)
			' rect.Width is reused as a scratch count after the background fill. "(1)" gets two
			' leading spaces and "(12)" none, so the numbers line up.
			rect.Width = 2 - sItem.Length
			If (rect.Width < 0) Then
				rect.Width = 0
			End If
			sItem = "".PadLeft(rect.Width + rect.Width) & "(" & sItem & ")  "
			If (lg.Dest_ICAO = "") Then
				e.Graphics.DrawString(sItem, e.Font, br, nLeft, nTop)
			Else
				e.Graphics.DrawString(sItem & FormatTime(lg.DepTime, 0, lg.Orig_UTCOffset_Std, lg.Orig_UTCOffset_Sum, nRepeat, bDay), e.Font, br, nLeft, nTop)
				If (bUseIATA) Then		' Allow for airports with no IATA...mark with * as unusable in this mode
					sItem = lg.Dest_IATA
					If (sItem = "") Then
						' In IATA mode a leading "*" marks an airport shown by ICAO because it has
						' no IATA code. GetAirportIndexByDes strips it again.
						sItem = "*" & lg.Dest_ICAO
					End If
				Else
					sItem = lg.Dest_ICAO
				End If
				e.Graphics.DrawString(sItem, fnt, br, nLeft + 70, nTop)
				e.Graphics.DrawString(FormatTime(lg.DepTime, lg.Duration, lg.Dest_UTCOffset_Std, lg.Dest_UTCOffset_Sum, nRepeat, False), fnt, br, nLeft + 115, nTop)

				' FN is <0 before a flight plan is opened.  
				' With the advent of breaking up the activities into legs, and the fact that all elements of a series may not share the same FN,
				' the sign of UseFN's value must not be lost.
				If (lg.FN <> 0) Then
					sItem = CStr(lg.FN)
				Else
					sItem = ""
				End If
				sItem = sItem.PadLeft(APLIST_IATA - sItem.Length, " "c)
				If (lg.TNG) Then
				  sItem &= "      x"
				End If
				e.Graphics.DrawString(sItem, fnt, br, nLeft + 155, nTop)
				sItem = CStr(lg.Alt)
				sItem = sItem.PadLeft(8 - sItem.Length, " "c)
				If (lg.UseFN > 0) Then
					sItem &= "      x"
				End If
				e.Graphics.DrawString(sItem, fnt, br, nLeft + 220, nTop)
				' Add days of week here
				If (nRepeat >= MINS_DAY) Then
					bDayDeparture = AdjustForTimeZone_DOW(lg.DepTime, False, lg.Orig_UTCOffset_Std, lg.Orig_UTCOffset_Sum, lg.DOW)
				Else
					For nX = 0 To 6
						bDayDeparture(nX) = False
					Next
				End If
				' Day markers start at x 287 and step 20 pixels per weekday, so the file reference
				' after the loop is drawn at x 427.
				nX = 287
				For nY = 0 To 6
					If (bDayDeparture(nY)) Then
						e.Graphics.DrawString("#", fnt, br, nLeft + nX, nTop)
					End If
					nX += 20
				Next
			End If
			
			' The rule is to write the leg# relative to the activity if possible, and write the activity Ref# if the leg is not selected
			If (lg.FileRef > 0 And Not (bConsolidate)) Then
				sItem = CStr(lg.FileRef)
				rect.Width = 2 - sItem.Length
				If (rect.Width < 0) Then
					rect.Width = 0
				End If
				sItem = "".PadLeft(rect.Width + rect.Width) & "(" & sItem & ")  "
				e.Graphics.DrawString(sItem, e.Font, br, nLeft + nX, nTop)
			End If
			br.Dispose()
		End If
		
	End Sub

	Private Function PutItemIntoList_LG(ByRef leg As LGListItem, _
										   ByVal nIndex As Integer, _
										   ByVal fSelect As Boolean _
										 ) As Integer
	' This function is used for inserting into the listbox...
	' Adding, inserting and replacing.
	' If leg is Nothing, we are adding or inserting and must create it from the other passed parameters.
	' If leg is not Nothing, we use it to replace the current selected aclistitem.
	' If fSelect is true, we select the new/modified al item.  The index of the section is returned.
	' If fSelect is false, the index of the current item is returned.
	' (..meaning it doesn't change, unless it is -1 and no aclistitem is selected.)

		If (nIndex < lbLegs.Items.Count) Then
			' Index -1 adds the leg, 0 or more replaces that row, and below -1 (Insert Leg) inserts it
			' before the selected row. With no selection nothing is inserted.
			If (nIndex = -1) Then	' Add a new leg to the listbox
				nIndex = lbLegs.Items.Add(leg)
			Else
				If (nIndex >= 0) Then
					lbLegs.Items.RemoveAt(nIndex)
				Else
					nIndex = lbLegs.SelectedIndex '...get selected index into the branch to be used in sort later.
				End If	
				If (nIndex <> -1) Then
					lbLegs.Items.Insert(nIndex, leg)
				End If
			End If
			If (leg.Dest_ICAO <> "") Then
				' Turning Sorted on sorts the existing items once. Turning it off again stops
				' later Insert calls from being placed by sort order.
				lbLegs.Sorted = True
			End If
			lbLegs.Refresh()
			lbLegs.Sorted = False
			currentLeg = leg
			If (fSelect) Then
				' After the sort the leg's position is unknown, so it is found by reference from
				' the bottom. Equal-valued duplicates therefore cannot be picked by mistake.
				nIndex = lbLegs.Items.Count - 1
				Do While (nIndex >= 0)
					If (lbLegs.Items.Item(nIndex) Is leg) Then		' Prevents errors for duplicates introduced by editing
						lbLegs.SelectedIndex = nIndex
						Exit Do
					End If
					nIndex -= 1
				Loop
			End If
		Else
			nIndex = -1
		End If
		
		Return nIndex

	End Function
	
	Private Sub RefreshList_LG()
	
		' Refreshes the items in the listbox after any global change.
	
		Dim nX As Integer

		For nX = 0 To lbLegs.Items.Count - 1
			lbLegs.Items(nX) = lbLegs.Items(nX)
		Next
	
	End Sub
	
	Private Function GetListItemByIndex_LG(ByVal nIndex As Integer) As LGListItem
	' Returns a pointer to the item at nindex in the listbox
		Dim lg As New LGListItem()

		If (nIndex >= 0 AndAlso nIndex < lbLegs.Items.Count) Then
			lg = DirectCast(lbLegs.Items.Item(nIndex), LGListItem)
			Return lg
		End If
		Return Nothing
	End Function
	
	Private Function GetSelectedListItem_LG() As LGListItem
	' Returns the currently selected listitem
		Return GetListItemByIndex_LG(lbLegs.SelectedIndex)
	End Function
	
	Private Function GetListItemIndexByItem_LG(ByRef leg As LGListItem) As Integer

		If (leg IsNot Nothing) Then
			Dim n As Integer
			Dim nX As Integer
			Dim lip As LGListItem

			' Search from the bottom up, to allow for possibility of duplicates,
			' in which case deletion will be the last one entered.
			For nX = lbLegs.Items.Count - 1 To 0 Step -1
				lip = DirectCast(lbLegs.Items.Item(nX), LGListItem)
				For n = 0 To 6
					' Any weekday that differs leaves n at 6 or less, so the field comparison
					' below is skipped.
					If (lip.DOW(n) Xor leg.DOW(n)) Then
						Exit For
					End If
				Next
				If (n > 6) Then
					If (lip.Orig_ICAO = leg.Orig_ICAO AndAlso _
					    lip.Dest_ICAO = leg.Dest_ICAO AndAlso _
							(lip.DepTime Mod MINS_DAY) = (leg.DepTime Mod MINS_DAY) AndAlso _
							(lip.ArrTime Mod MINS_DAY) = (leg.ArrTime Mod MINS_DAY) AndAlso _
							lip.FN = leg.FN AndAlso _
							lip.TNG = leg.TNG AndAlso _
							lip.Alt = leg.Alt _
							 ) Then
						Exit For
					End If
				End If
			Next
			Return nX
		End If
		Return -1
		
	End Function
	
	Private Function GetListItemIndexByStr_LG(ByVal sLeg As String) As Integer
		Return lbLegs.FindString(sLeg)
	End Function
	
	Private Function GetDestICAOByIndex_LG(ByVal nIndex As Integer) As String
		Dim lg As LGListItem = GetListItemByIndex_LG(nIndex)
		If (lg IsNot Nothing) Then
			Return lg.Dest_ICAO
		End If
		Return ""
	End Function

	Private Function DeleteListItemByIndex_LG(ByVal nIndex As Integer, _
														 ByVal bSelect As Boolean _
														  ) As Integer
		' Deletes the listitem at nIndex from the listbox.
		' If bSelect is true, index selection will be adjusted to item at nIndex.
		' If bSelect is False, no selection will be arranged, and index returned will be -1
	
		Dim nIndex_Selected As Integer
	
		If (nIndex >= 0 AndAlso nIndex < lbLegs.Items.Count) Then
			nIndex_Selected = lbLegs.SelectedIndex
			lbLegs.Items.RemoveAt(nIndex)
			If (bSelect AndAlso nIndex = nIndex_Selected) Then
				' Removing the last row moves the selection up one. An emptied list ends at -1
				' with nothing selected.
				If (nIndex = lbLegs.Items.Count) Then
					nIndex -= 1
				End If
				If (nIndex >= 0) Then
					lbLegs.SelectedIndex = nIndex
				End If
			End If
		Else
			nIndex = -1
		End If
		Return nIndex
		
	End Function
	
	Private Sub DeleteSelectedListItem_LG()
		' Always takes the first selected index, because each removal shifts the indices after it
		' and updates SelectedIndices.
		Do While (lbLegs.SelectedIndices.Count > 0)
			DeleteListItemByIndex_LG(lbLegs.SelectedIndices(0), False)
		Loop
	End Sub
	
	Private Function MakeCopyOfItem_LG(ByRef leg As LGListItem, ByVal nForDay As Integer) As LGListItem

	' Makes a copy of the aclistitem and returns it.
	' An INVALID day of the week code or 0-6...left as is
	' If a 0-6 day of the week code IS PASSED...all times and DOW fields for DOW are forced to nForDay
		
		Dim lg2 As LGListItem = New LGListItem()
		Dim nX As Integer

		lg2 = New LGListItem()
		lg2.Orig_ICAO = leg.Orig_ICAO
		lg2.Orig_HasUTCOffset = leg.Orig_HasUTCOffset
		lg2.Orig_UTCOffset_Std = leg.Orig_UTCOffset_Std
		lg2.Orig_UTCOffset_Sum = leg.Orig_UTCOffset_Sum
	
		lg2.Dest_ICAO = leg.Dest_ICAO
		lg2.Dest_IATA = leg.Dest_IATA
		lg2.Dest_HasUTCOffset = leg.Dest_HasUTCOffset
		lg2.Dest_UTCOffset_Std = leg.Dest_UTCOffset_Std
		lg2.Dest_UTCOffset_Sum = leg.Dest_UTCOffset_Sum

		lg2.FN = leg.FN
		lg2.TNG = leg.TNG
		lg2.Alt = leg.Alt

		lg2.UseFN = leg.UseFN
		lg2.IsUserETA = leg.IsUserETA
		lg2.Duration = leg.Duration
		lg2.FileRef = leg.FileRef
		If (nForDay >= 0 And nForDay <= 6) Then
			' Worked example: a DepTime of 2*MINS_DAY + 600 copied for day 4 becomes 4*MINS_DAY +
			' 600.
			lg2.DepTime = CInt((leg.DepTime Mod MINS_DAY) + (nForDay * MINS_DAY))
			lg2.ArrTime = CInt((leg.ArrTime Mod MINS_DAY) + (nForDay * MINS_DAY))
			lg2.DOW(nForDay) = True
		Else
			lg2.DepTime = leg.DepTime
			lg2.ArrTime = leg.ArrTime
			For nX = 0 To 6
				If (leg.DOW(nX)) Then
					lg2.DOW(nX) = True
				End If
			Next
		End If
		
	  Return lg2
	
	End Function

	Private Function UnknownLocalTimeInList_LG() As Boolean

		Dim bDes As Boolean = False
		Dim lg As LGListItem
		Dim nX As Integer

		For nX = 0 To lbLegs.Items.Count - 1
			lg = DirectCast(lbLegs.Items.Item(nX), LGListItem)
			If (Not lg.Orig_HasUTCOffset OrElse Not lg.Dest_HasUTCOffset) Then
				bDes = True
				Exit For
			End If
		Next
		Return bDes
		
	End Function

	Private Function ConsolidateLeg(ByVal leg As LGListItem) As Integer
		Dim nX As Integer
		Dim lip As LGListItem
		
		For nX = 0 To lbLegs.Items.Count - 1
			lip = DirectCast(lbLegs.Items.Item(nX), LGListItem)
			If (lip.Dest_ICAO.Equals(leg.Dest_ICAO, StringComparison.InvariantCultureIgnoreCase) AndAlso lip.FN = leg.FN AndAlso lip.UseFN = leg.UseFN AndAlso lip.Alt = leg.Alt) Then
				' Only a departure within 2 minutes of the same day time, with matching
				' destination, FN, UseFN and Alt, merges. The first such row decides the result.
				If (Math.Abs(lip.DepTime Mod MINS_DAY - leg.DepTime Mod MINS_DAY) <= 2) Then
					If (Not (CombineLegDOW(lip.DOW, leg.DOW))) Then
						nX = -1
					Else
						leg.DOW = lip.DOW
					End If
					Return nX
				End If
			End If
		Next
		Return -1

	End Function

	''' <summary>
	''' Returns -1 both when several rows are selected and when none is.
	''' </summary>
	Private Function CheckMultListItemsSelected_LG(ByVal bErrMsg As Boolean) As Integer

	' Displays an error msg if more than one item selected
	' Returns the index into the listbox of the selected item

		If (lbLegs.SelectedIndices.Count > 1) Then
			If (bErrMsg) Then
				MsgBox("Multiple legs selected. Please select only one.")
			End If
			Return -1
		End If

		Return lbLegs.SelectedIndex

	End Function

#End Region
#Region "Airport List Searching/Indexing"
	
	Friend Function GetAirportIndexByICAO(ByVal sICAO As String) As Integer
	' This function returns the index into the ICAO index of sICAO
	' The comma is added to prevent a false match (US vs USXXX)
	' sICAO should be 3 or 4 chars or "" here.
		
		Dim nResult As Integer 
		Dim sAP As String
		
		sICAO = ExtractAPDes(sICAO)
		If (sICAO.Length >= 3) Then
			' BinarySearch never finds "CODE," exactly, because index entries carry a row number
			' after the comma; -1 minus a miss is the insertion point, where any entry starting
			' with "CODE," must sit.
			nResult = -1 - listICAOIndex.BinarySearch((sICAO & ","), New AsciiCompare())
			' An insertion point equal to Count means every entry sorts before the key, so there
			' is no match.
			If (nResult < listICAOIndex.Count) Then
				sAP = listICAOIndex.Item(nResult)
				If (sAP.StartsWith((sICAO & ","), StringComparison.InvariantCultureIgnoreCase)) Then
					' Val reads the row number after the first comma, so an entry "ABCD,1234"
					' gives row 1234 of listAirportList. The appended space and comma keep
					' Substring in range when the entry lacks a tail.
					nResult = CInt(Val((sAP & " ").Substring((sAP & ",").IndexOf(",") + 1)))
					If (nResult >= 0 AndAlso nResult < listAirportList.Count) Then
						Return nResult
					End If
				End If
			End If
		End If
		Return -1
		
	End Function
	
	Friend Function GetAirportIndexByIATA(ByVal sIATA As String) As Integer
	
		Dim nResult As Integer
		Dim sAP As String

		sIATA = ExtractAPDes(sIATA)
		If (sIATA.Length = 3) Then
			' Same complement lookup as the ICAO index. IATA codes must be exactly 3 characters,
			' while ICAO codes need at least 3.
			nResult = -1 - listIATAIndex.BinarySearch((sIATA & ","), New AsciiCompare())
			If (nResult < listIATAIndex.Count) Then
				sAP = listIATAIndex.Item(nResult)
				If (sAP.StartsWith((sIATA & ","), StringComparison.InvariantCultureIgnoreCase)) Then
					nResult = CInt(Val((sAP & " ").Substring((sAP & ",").IndexOf(",") + 1)))
					If (nResult >= 0 AndAlso nResult < listAirportList.Count) Then
						Return nResult
					End If
				End If
			End If
		End If
		Return -1

	End Function
	
	Friend Function GetAirportIndexByDes(ByVal sDes As String) As Integer
	
		If (bUseIATA) Then
			' The "*" prefix means the rest is an ICAO code, so it is searched in the ICAO index
			' even in IATA mode.
			If (sDes.StartsWith("*", StringComparison.InvariantCultureIgnoreCase)) Then
				sDes = sDes.Substring(1)
			Else
				Return GetAirportIndexByIATA(sDes)
			End If
		End If
		
		Return GetAirportIndexByICAO(sDes)
	
	End Function
	
	Friend Function GetAirportICAO(ByVal sDes As String) As String
	' This function accepts an airport description.
	' If it is an ICAO code, returns that code.
	' If it is an IATA code, it looks up the associated ICAO (even in bUseIATA=False mode)
	' In all modes, we attempt to return an ICAO code from the supplied designator, but this
	' is a last resort.  If the supplied designator was not in USiata mode, it may be
	' a substitute ICAO taken from the trailing portion of an unrecognized IATA code in USiata mode.

		Dim nIndex_Orig As Integer = GetAirportIndexByDes(sDes)
		Dim aplist_Orig() As String
		Dim sICAO As String	' working string

		If (nIndex_Orig <> -1) Then
			aplist_Orig = Split(listAirportList(nIndex_Orig), "|")
			Return DirectCast(aplist_Orig(9), String)
		ElseIf (bUseIATA) Then			' Here, if not a designator in the list...can't know the ICAO using IATA only
			Return ""
		End If
		
		' As a fallback, the first word is accepted as an ICAO code only when it is 3 or 4
		' characters long.
		sICAO = sDes.Substring(0, (sDes & " ").IndexOf(" ")).ToUpper()
		nIndex_Orig = sICAO.Length
		If (nIndex_Orig >= 3 AndAlso nIndex_Orig <= 4) Then
			Return sICAO
		End If

		Return ""

	End Function

	Friend Function GetAirportDesByICAO(ByVal sICAO As String, ByVal fCity As Boolean) As String
	' Expects the passed string to be the ICAO code for a presumed valid airport.

	' If bUseIATA=False, sICAO is an ICAO code in all letter, so this function returns sICAO unmodified.
	' If bUseIATA=True, sICAO is an ICAO code in all letter that has an associated IATA code,
	' this function returns that IATA code.
	' If there is no associated IATA code, or the airport is not recognized, returns the ICAO
	' code with an asterisk prepended (which is how it appears in the ICAO code if no IATA
	' code was found.

		Dim nIndex_Orig As Integer = -1
		Dim sResult As String = ""
		
		' Only text before the first space is kept, which drops a " (City)" suffix like the one
		' added below.
		sICAO = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).ToUpper()

		If (bUseIATA) Then
			nIndex_Orig = GetAirportIndexByICAO(sICAO)
			If (nIndex_Orig <> -1) Then
				sResult = DirectCast(Split(listAirportList(nIndex_Orig), "|")(10), String)
			End If
			If (sResult = "") Then
			' Airport not found OR entry lacking IATA
				sResult = "*" & sICAO
			End If
		Else
			sResult = sICAO
		End If

		If (fCity) Then
			If (nIndex_Orig = -1) Then
				' In ICAO mode no lookup has run yet, so the city is found from the code itself.
				nIndex_Orig = GetAirportIndexByICAO(sResult)
			End If
			If (nIndex_Orig <> -1) Then
				sResult &= " (" & Split(listAirportList(nIndex_Orig), "|")(2) & ")"
			End If
		End If

		Return sResult

	End Function

	Friend Function GetAirportIATAByICAO(ByVal sICAO As String) As String
	' Expects the passed string to be the ICAO code for a presumed valid airport.

		Dim nIndex_Orig As Integer = -1
		Dim sResult As String = ""
		
		sICAO = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).ToUpper()
		nIndex_Orig = GetAirportIndexByICAO(sICAO)
		If (nIndex_Orig <> -1) Then
			sResult = DirectCast(Split(listAirportList(nIndex_Orig), "|")(10), String)
		End If
		Return sResult

	End Function
	
	Friend Function GetAirportDataByIndex(ByVal nIndex As Integer) As String()
		If (nIndex >= 0 AndAlso nIndex < listAirportList.Count) Then
			Return Split(listAirportList(nIndex), "|")
		End If
		Return EmptyAirport("")
	End Function

	Friend Function GetAirportDataByICAO(ByVal sICAO As String) As String()
	' Searches list for ICAO and returns array of data if found
	' Else returns empty airport with ICAO set from the passed string
		Dim nIndex As Integer = GetAirportIndexByICAO(sICAO)
		If (nIndex<>-1) Then
			Return Split(listAirportList(nIndex), "|")
		End If
		Return EmptyAirport(sICAO)
	End Function

	Friend Function GetAirportDataByDes(ByVal sDes As String) As String()
	' Searches list for an Airport (ICAO p-IATA code as appropriate) and returns it if found
	' Else returns empty airport with ICAO or IATA set from the passed string
	
		Dim nIndex As Integer = GetAirportIndexByDes(sDes)
		If (nIndex<>-1) Then
			Return Split(listAirportList(nIndex), "|")
		End If
		
		If (bUseIATA) Then	' becuase airport designators may be lacking from the list, but not ICAO
			If (sDes.StartsWith("*", StringComparison.InvariantCultureIgnoreCase)) Then
				sDes = sDes.Substring(1)
			Else
				sDes = ""
			End If
		End If
		
		Return EmptyAirport(sDes)
	
	End Function
	
	Private Function GetUTCOffsetByICAO(ByVal sICAO As String, ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer, ByRef bHasUTCOffset As Boolean) As String()
	' Gets the UTC offset for the airport sICAO.
	' If there was a failure to identify UTC offset data successfully,
	' the offsets will be set at 0.
	
	' The Function result is the airport data record.
	
		Dim sOffset_S As String = ""
		Dim sOffset_D As String = ""
		Dim aplist(APLIST_SIZE - 1) As String
	
		aplist = GetAirportDataByICAO(sICAO)
		GetLocalTimeOffsets(aplist(0), aplist(1), aplist(2), sOffset_S, sOffset_D)
		bHasUTCOffset = (sOffset_S<>"")
		If (bHasUTCOffset) Then
			' Offsets are read in hours and stored in minutes, so "-5.5" becomes -5.5 × MINS_HOUR.
			nUTCOffset_Std = CInt(Val(sOffset_S) * MINS_HOUR)
			nUTCOffset_Sum = CInt(Val(sOffset_D) * MINS_HOUR)
		Else
			' Without offset data both values are 0, so the airport is handled as if on UTC.
			nUTCOffset_Std = 0
			nUTCOffset_Sum = 0
		End If
		Return aplist
	End Function
	
	Public Function EmptyAirport(ByVal sICAO As String) As String()
	' In AirportEntry UI mode, fields that may not be entered are marked with "-".
		Dim i As Integer
		Dim aplist(APLIST_SIZE - 1) As String
		
		' Clears all APLIST_SIZE slots. Index 9 holds the ICAO code and index 10 the IATA code, as
		' read elsewhere in this class.
		For i = 0 To APLIST_IATA
			aplist(i) = ""
		Next
		
		If (sICAO.StartsWith("*", StringComparison.InvariantCultureIgnoreCase)) Then
			sICAO = sICAO.Substring(1)
		End If

		aplist(9) = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).ToUpper()
		aplist(0) = "-"
		aplist(1) = "-"
		aplist(2) = "-"
		aplist(3) = "-"
		
		Return aplist
	End Function

	Private Sub UpdateAirportFromText(ByVal sAP_TTools As String, ByRef aplist() As String)
	
		Dim aptext() As String = Split(sAP_TTools, ",")

		' Only text with exactly four comma-separated fields updates the record. Anything else
		' leaves aplist unchanged.
		If (aptext.GetUpperBound(0) = 3) Then
			aplist(4) = aptext(1)		' longitude
			aplist(5) = aptext(2)		' latitude
			' Worked example: 1000 feet / 3.28 is written as "304.9".
			aplist(6) = Format((Val(aptext(3)) / 3.28), "#.0")		' convert feet to meters
			' Need some way of dealing with this.
			aplist(7) = "*"
			aplist(8) = "*"
		End If

	End Sub

	Friend Sub AddToAirportList(ByRef sAP As String)
		' The list must stay sorted with AsciiCompare for this BinarySearch. A line already
		' present is not added again.
		Dim nIndex As Integer = listAirportList.BinarySearch(sAP, New AsciiCompare())
		If (nIndex < 0) Then
			nIndex = -(nIndex + 1)
			If (nIndex < listAirportList.Count) Then
				listAirportList.Insert(nIndex, sAP)
			Else
				listAirportList.Add(sAP)
			End If
			' Every row after the insertion point shifts by one, so the stored index numbers must
			' be rebuilt.
			MakeAPIndicesLists()
		End If
	End Sub

	Friend Function GetAirportList() As Boolean

		listAirportList.Clear()
		listICAOIndex.Clear()
		listIATAIndex.Clear()

		If (ReadTextFile_List(Application.StartupPath & "\AirportList.dat", listAirportList)) Then
			' Sorted with the same comparer BinarySearch uses. The ICAO and IATA indices are left
			' empty here, and a failed read leaves all three lists empty.
			listAirportList.Sort(New AsciiCompare())
			Return True
		End If

		Return False

	End Function
#End Region
End Class
End Namespace
