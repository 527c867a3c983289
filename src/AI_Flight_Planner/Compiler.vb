Option Strict On
Option Explicit On

Namespace AI_Flight_Planner
Module Compiler

    ' Flight Simulator Traffic BGL File Format

    ' A traffic bgl file comprises a 252-byte Header and four Data areas of varying length.
    ' Numerals are stored low byte first.
    ' Strings are null-terminated.

    ' Linkage within the file is by 4-byte offsets from the beginning of the file.

    ' Header (252 bytes)
    ' No index offset included within the block : index is fixed from byte 172
    ' to byte 251 followed immediately by the Data block.
    ' Types in order of processing
    ' 01 = Airports
    ' 02 = Aircraft
    ' 03 = Flight Plans FS9
    ' 05 = Flight Plans FSX
    ' 04 = Sector Crossings FS9
    ' 06 = Sector Crossings FSX

    Private Const BGLHEADER_SIZE As Integer = 252

    ''' <summary>
    ''' Offset of the 4-byte count of index records; CompileTrafficFile writes 4 here.
    ''' </summary>
    Private Const BGLHEADER_INDEX_QTY As Integer = 168
    ''' <summary>
    ''' Four 20-byte index records start here, at 172, 192, 212 and 232, filling the header exactly
    ''' up to byte 251.
    ''' </summary>
    Private Const INDEX_START As Integer = 172

    ' INDEX RECORD starts here !!
    Private Const INDEX_RECSIZE As Integer = 20
    ''' <summary>
    ''' Offsets inside one index record: item count at 0, record size at 4, a field MakeIndexRecord
    ''' sets to 1 at 8, section type at 12 and the section's absolute file offset at 16.
    ''' </summary>
    Private Const INDEX_QTY As Integer = 0
    Private Const DATA_QTY As Integer = 0
    Private Const DATA_RECSIZE As Integer = 4
    Private Const DATA_UNKNOWN As Integer = 8
    Private Const DATA_ID As Integer = 12
    ''' <summary>
    ''' Section type codes stored at DATA_ID; CheckTrafficFile expects 1, 2 and then 3 or 5 in the
    ''' first three index records.
    ''' </summary>
    Private Const DATA_ID_AP As Integer = 1
    Private Const DATA_ID_AC As Integer = 2
    Private Const DATA_ID_FP_FS9 As Integer = 3
    Private Const DATA_ID_SC_FS9 As Integer = 4
    Private Const DATA_ID_FP_FSX As Integer = 5
    Private Const DATA_ID_SC_FSX As Integer = 6
    Private Const DATA_OFFSET As Integer = 16
    ' INDEX RECORD ends here !!

    ' ITEM RECORD starts here !!
    Private Const ITEM_OFFSET As Integer = 4
    ''' <summary>
    ''' Every section opens with a table of 8-byte items, each a 4-byte key (ICAO, aircraft number
    ''' or plan reference) followed by the absolute offset of that item's data record.
    ''' </summary>
    Private Const ITEM_INDEX_SIZE As Integer = 8
    ' ITEM RECORD ends here !!

    ' AIRPORT RECORD starts here !!
    Private Const AP_ICAO As Integer = 0
    ''' <summary>
    ''' Airport data record: ICAO at 0, latitude at 4 and longitude at 8 as 4-byte integers, 2-byte
    ''' elevation at 12, 16 bytes in all.
    ''' </summary>
    Private Const AP_LAT As Integer = 4
    Private Const AP_LON As Integer = 8
    Private Const AP_ELEV As Integer = 12
    Private Const AP_SIZE As Integer = 16

    Private Const KLAT As Double = 1.570521485534928E-07
    Private Const KLON As Double = 1.4629180792671596E-09

    ' This normally sorts at the top of the list and contains zeroes for the numeric fields.
    Private Const DUMMY_AP_FILEITEM_ICAO As String = "*#@"
    ' AIRPORT RECORD ends here !!

    ' AIRCRAFT RECORD starts here !!
    Private Const AC_RECSIZE As Integer = 0
    ''' <summary>
    ''' Aircraft data record: 2-byte record length at 0, reference number (stored as RefNo - 1) at
    ''' 4, cruise at 8 and a null-terminated title from 10.
    ''' </summary>
    Private Const AC_REFNO As Integer = 4
    Private Const AC_CRUISE As Integer = 8
    Private Const AC_TITLE As Integer = 10
    ' AIRCRAFT RECORD ends here !!

    ' FLIGHT PLAN RECORD starts here !!
    Private Const FP_RECLEN As Integer = 0
    ''' <summary>
    ''' Flight plan data record: total length at 0, plan reference at 4, aircraft reference (ACRefNo
    ''' - 1) at 8, registration of up to 8 bytes at 12, level byte at 20, repeat/IFR flag byte at 21
    ''' and legs from 22.
    ''' </summary>
    Private Const FP_FPREF As Integer = 4
    Private Const FP_ACREFNO As Integer = 8
    Private Const FP_ACREG As Integer = 12
    Private Const FP_LEVEL As Integer = 20
    Private Const FP_OTHERDATA As Integer = 21
    Private Const FP_LEGS_START As Integer = 22
    ''' <summary>
    ''' Altitude and flight number share one 3-byte field: the low 10 bits hold the altitude and the
    ''' bits above hold the flight number, so dividing by 1024 separates them.
    ''' </summary>
    Private Const LEG_ALT_FN_DIV As Integer = 1024
    ''' <summary>
    ''' Masks for the plan flag byte (repeat code in the low three bits, IFR bit) and for the leg
    ''' flag byte (use-flight-number and touch-and-go bits).
    ''' </summary>
    Private Const LEG_REPEAT_MASK As Integer = 7
    Private Const LEG_IFR_VFR_MASK As Integer = 8
    Private Const LEG_USEFN_MASK As Integer = 1
    Private Const LEG_TNG_MASK As Integer = 2
    Private Const Leg_USERETA_MASK As Integer = 128
    ''' <summary>
    ''' Leg positions are taken from nLeg_Size and the offsets below, which SetLegOffsets sets to a
    ''' 12- or 16-byte layout depending on bFSX.
    ''' </summary>
    Private Const LEG_SIZE As Integer = 12

    ''' <summary>
    ''' Leg field offsets and time width, filled by SetLegOffsets from bFSX; any code that reads or
    ''' writes legs must call SetLegOffsets after bFSX has been set.
    ''' </summary>
    Dim nAITimeBytes As Integer
    Dim nLeg_DepTime As Integer
    Dim nLeg_ArrTime As Integer
    Dim nLeg_Dest As Integer
    Dim nLeg_Alt_FN As Integer
    Dim nLeg_Flags As Integer
    Dim nLeg_Size As Integer

    ' FLIGHT PLAN RECORD ends here !!

    ' SECTOR CROSSING RECORD starts here !!
    Private Const SC_RECLEN As Integer = 0
    ''' <summary>
    ''' Sector crossing record: length at 0, sector id at 4, then crossings from 8, each a plan
    ''' reference with entry and exit times, 8 bytes in the FS9 layout and 12 in the FSX one.
    ''' </summary>
    Private Const SC_SREF As Integer = 4
    Private Const SC_SC_START As Integer = 8
    Private Const SC_SC_FPREF As Integer = 0
    Private Const SC_SC_ENTRY As UInt32 = 4
    Private Const SC_SC_EXIT As UInt32 = 6
    Private Const SC_SC_SIZE_FS9 As Integer = 8
    Private Const SC_SC_SIZE_FSX As Integer = 12
    ''' <summary>
    ''' Sector grid constants: a sector number comes from the colatitude times SECTORS_PER_RAD_NS
    ''' and the longitude plus pi times SECTORS_PER_RAD_EW, each truncated.
    ''' </summary>
    Private Const NM_PER_RAD As Double = 3437.7467707849396
    Private Const TWO_PI As Double = 6.283185307179586
    Private Const HALF_PI As Double = 1.5707963267948966
    Private Const SECTORS_PER_RAD_EW As Double = 61.11549814728781
    Private Const SECTORS_PER_RAD_NS As Double = 81.48733086305042
    ''' <summary>
    ''' FSX times are a 24-bit fraction of the repeat period scaled by BIT_24, with the repeat code
    ''' in the byte above.
    ''' </summary>
    Private Const BIT_24 As Integer = 16777216
    Private Const BIT_25 As Integer = 33554432
    ' SECTOR CROSSING RECORD ends here !!

    ' The 'Bitfield' is actually one byte (8 bits):
    ' ifr_vfr_flag = bitfield & 0x08;
    ' flightLegRepeat = bitfield & 0x7;

    Private bAP() As Byte
    ''' <summary>
    ''' Section buffers built by the Compile functions and written by CompileTrafficFile; bSC is
    ''' shared by the sector index and then the sector crossing table, each written out before the
    ''' next fills it.
    ''' </summary>
    Private bAC() As Byte
    Private bFP() As Byte
    Private bSC() As Byte

    ''' <summary>
    ''' True for the FSX layouts (4-byte times, 16-byte legs, 12-byte crossings), False for FS9; it
    ''' steers SetLegOffsets, EncodeAITime, DecodeAITime and the sector table builders.
    ''' </summary>
    Private bFSX As Boolean

    ''' <summary>
    ''' Sector records kept sorted by sector id through the binary-search inserts in
    ''' SaveSectorCrossing; a compile creates only the list that matches bFSX.
    ''' </summary>
    Private listSC_FS9 As List(Of SC_FS9)
    Private listSC_FSX As List(Of SC_FSX)
    ''' <summary>
    ''' nFPs counts the plans with ACRefNo &gt;= 0 that CompileFlightPlans writes; nSCs counts saved
    ''' crossings and is lowered when MakeSectorIndex removes duplicates.
    ''' </summary>
    Private nFPs As Integer
    Private nSCs As Integer


    ''' <summary>
    ''' The first 16 header bytes of every compiled file, also compared byte by byte by
    ''' CheckTrafficFile; the three values below go to fixed header offsets.
    ''' </summary>
    Private BGLHEADER_0() As Byte = { _
        &H1, &H0, &H56, &H9D, &H98, &H0, _
        &HAA, &H62, &H67, &HFF, &HFF, &HFF, _
        &HFF, &HFF, &H0, &H0}
    Private BGLHEADER_H2E As Byte = &HA8
    Private BGLHEADER_H76() As Byte = {&H21, &H43, &H65, &H87}
    Private BGLHEADER_H94 As Byte = &HCA

    Dim bCompiledAIFP_Normal As Boolean = False

    ''' <summary>
    ''' Repeat period in minutes for each 3-bit repeat code, from 60 up to 10080; code 6 is a
    ''' 1440-minute day.
    ''' </summary>
    Private nRepeat_M() As Integer = {60, 120, 240, 360, 480, 720, 1440, 10080}

    Private bHeader(251) As Byte

    ''' <summary>
    ''' Returns True only when every section read returned an empty message, no exception occurred
    ''' and the user did not abort. A file that fails CheckTrafficFile leaves bError at its initial
    ''' True.
    ''' </summary>
    Friend Function DecompileTrafficBGL(ByRef sTrafficPath As String, ByRef listAP As List(Of APListItem), _
            ByRef listAC As List(Of ACListItem), ByRef listFP As List(Of FPListItem)) As Boolean

        Dim bHeader(BGLHEADER_SIZE - 1) As Byte
        Dim bData(1000) As Byte
        Dim nOffset As Integer
        Dim nBytes As Integer
        Dim nID As Integer
        Dim s As String, sMsg As String = ""
        Dim nDecompilersForm As Integer
        Dim i As Integer
        Dim bError As Boolean = True

        ' Reset so that only a dummy entry found in this file triggers the cruise doubling below.
        bCompiledAIFP_Normal = False

        Dim fiTraffic As New IO.FileInfo(sTrafficPath)
        Dim fs As IO.FileStream = fiTraffic.OpenRead

        Try
            fs.Read(bHeader, 0, BGLHEADER_SIZE)

            If CheckTrafficFile(bHeader, False) Then
                nOffset = INDEX_START

                For nDecompilersForm = 1 To 4
                    ' Each pass reads one index record. i becomes the section's absolute offset
                    ' and is also passed as iStart, so the readers can turn absolute offsets into
                    ' positions in bData.
                    i = CInt(System.BitConverter.ToUInt32(bHeader, nOffset + DATA_OFFSET))
                    nID = CInt(System.BitConverter.ToUInt32(bHeader, nOffset + DATA_ID))
                    nOffset += INDEX_RECSIZE
                    If nDecompilersForm < 0 Then
                        nBytes = CInt(System.BitConverter.ToUInt32(bHeader, nOffset + DATA_OFFSET)) - i
                    Else
                        ' The section is read from its start to the end of the file; each reader
                        ' stops at the end of its own item table, so bytes of later sections are
                        ' ignored.
                        nBytes = CInt(fs.Length - i)
                    End If
                    ' bData only grows, so a smaller section read later reuses the larger buffer.
                    If nBytes > UBound(bData) Then ReDim bData(nBytes - 1)
                    fs.Position = i
                    fs.Read(bData, 0, nBytes)

                    s = ""

                    Select Case nID

                        Case DATA_ID_AP
                            sMsg = DecompileAirports(bData, i, listAP)

                        Case DATA_ID_AC
                            sMsg = DecompileAircraft(bData, i, listAC)

                        Case DATA_ID_FP_FS9, DATA_ID_FP_FSX
                            bFSX = nID = DATA_ID_FP_FSX
                            sMsg = DecompileFlightPlans(bData, i, listFP)

                        ' Sector crossing sections are not read back; CompileTrafficFile rebuilds
                        ' them from the plans.
                        Case DATA_ID_SC_FS9, DATA_ID_SC_FSX

                        Case Else
                            sMsg = "Unexpected data found in file"

                    End Select

                    ' An abort or a section message stops the remaining sections, and the message
                    ' is shown once.
                    If FlightPlanner.bAbort Then Exit For
                    If sMsg <> "" Then
                        MsgBox(sMsg)
                        Exit For
                    End If

                Next

                bError = (sMsg <> "")
                ' Example: a cruise of 450 written as 225 by CompileAircraft reads back as 225,
                ' and adding Cruise to itself restores 450.
                If bCompiledAIFP_Normal Then
                    For nDecompilersForm = 0 To listAC.Count - 1
                        listAC(nDecompilersForm).Cruise += listAC(nDecompilersForm).Cruise
                    Next

                End If

            Else

                MsgBox("""" & sTrafficPath & """ is not a MSFS traffic file.")

            End If

        Catch ex As Exception

            MsgBox("Unable to decompile """ & sTrafficPath & """." & ControlChars.CrLf & ex.Message)
            bError = True

        Finally

            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If

        End Try

        Return Not (bError Or FlightPlanner.bAbort)

    End Function

    ''' <summary>
    ''' Walks the item table, reads each airport data record and adds it to listAP. Consecutive
    ''' items with the same ICAO are taken once, and the dummy entry only sets bCompiledAIFP_Normal.
    ''' Always returns an empty message.
    ''' </summary>
    Private Function DecompileAirports(ByRef data() As Byte, _
                                       ByVal iStart As Integer, _
                                       ByRef listAP As List(Of APListItem)) As String

        ' The progress maximum is the list's count before decoding, not the number of airports in
        ' the file.
        FlightPlanner.NewProgressBar_2(listAP.Count, "Decompiling Airports", "Airports")

        Dim nAirport As APListItem
        Dim i As Integer, iIndex As Integer
        Dim sLastICAO As String = ""
        Dim iMax As Integer

        ' The first item's data offset marks where the item table ends, because data records
        ' follow it directly. Example: a section at 252 with 3 items has data from 276, so iMax =
        ' 276 - 252 - 1 = 23 and i takes 0, 8 and 16.
        iMax = CInt(System.BitConverter.ToUInt32(data, ITEM_OFFSET)) - iStart - 1

        For i = 0 To iMax Step ITEM_INDEX_SIZE

            Application.DoEvents()
            If FlightPlanner.bAbort Then Exit For
            FlightPlanner.IncProgressBar_2(1)

            nAirport = New APListItem

            With nAirport

                ' Offsets in the file are absolute; subtracting iStart gives the position inside
                ' data.
                iIndex = System.BitConverter.ToInt32(data, i + 4) - iStart
                ' At most 4 characters are read, because a full 4-letter ICAO has no terminating
                ' zero.
                GetStringFromBytes(.ICAO, data, iIndex + AP_ICAO, 4)

                ' Only the immediately preceding item is compared, so duplicate ICAOs are merged
                ' only when they sit next to each other in the table.
                If .ICAO <> sLastICAO Then

                    ' This is a different airport from the previous

                    sLastICAO = .ICAO

                    .Latitude = System.BitConverter.ToInt32(data, iIndex + AP_LAT) * KLAT
                    .Longitude = System.BitConverter.ToInt32(data, iIndex + AP_LON) * KLON
                    .Elevation = System.BitConverter.ToInt16(data, iIndex + AP_ELEV)
                    .PositionKnown = True

                    .Valid = True

                    ' CompileAirports writes the dummy with exactly these values when bCompileRaw
                    ' is off; it is dropped here and only marks the file as compiled that way.
                    If .ICAO = DUMMY_AP_FILEITEM_ICAO AndAlso .Latitude = 0 AndAlso _
                            .Longitude = 0 AndAlso .Elevation = 0 Then

                        bCompiledAIFP_Normal = True

                    Else

                        listAP.Add(nAirport)

                    End If

                End If

            End With

        Next

        FlightPlanner.CloseProgressBar_2("Airports")

        Return ""

    End Function

    Private Function DecompileAircraft(ByRef data() As Byte, _
                                       ByVal iStart As Integer, _
                                       ByRef listAC As List(Of ACListItem)) As String

        FlightPlanner.NewProgressBar_2(listAC.Count, "Decompiling Aircraft", "Aircraft")

        Dim nCraft As ACListItem
        Dim iIndex As Integer
        Dim i As Integer
        Dim iMax As Integer

        iMax = CInt(System.BitConverter.ToUInt32(data, ITEM_OFFSET)) - iStart - 1

        For i = 0 To iMax Step ITEM_INDEX_SIZE

            Application.DoEvents()
            If FlightPlanner.bAbort Then Exit For
            FlightPlanner.IncProgressBar_2(1)

            nCraft = New ACListItem

            With nCraft

                iIndex = System.BitConverter.ToInt32(data, i + 4) - iStart

                ' The file stores RefNo - 1, so adding 1 restores it; a stored -1 reads back as 0.
                .RefNo = System.BitConverter.ToInt16(data, iIndex + AC_REFNO) + 1
                .Cruise = System.BitConverter.ToUInt16(data, iIndex + AC_CRUISE)
                GetStringFromBytes(.Title, data, iIndex + AC_TITLE, -1)

                .Valid = True

                ' A record with stored reference -1, zero cruise and an empty title is not added;
                ' it only marks the file as having halved cruise speeds.
                If .RefNo = 0 AndAlso .Cruise = 0 AndAlso .Title = "" Then
                    bCompiledAIFP_Normal = True
                Else
                    listAC.Add(nCraft)
                End If

            End With

        Next

        FlightPlanner.CloseProgressBar_2("Aircraft")

        Return ""

    End Function

    ''' <summary>
    ''' For each item, reads the plan header, then reads legs until the record length is used up.
    ''' Times are decoded by DecodeAITime, and each leg's duration is derived from its departure and
    ''' arrival times.
    ''' </summary>
    Private Function DecompileFlightPlans(ByRef data() As Byte, _
                                          ByVal iStart As Integer, _
                                          ByRef listFP As List(Of FPListItem)) As String

        FlightPlanner.NewProgressBar_2(listFP.Count, "Decompiling Flight Plans", "Flight Plans")
        SetLegOffsets()

        Dim nPlan As FPListItem
        Dim nIndex As Integer, i As Integer
        Dim iRepeat As Integer
        Dim nLegPtr As Integer, nn As Integer
        Dim nLeg As FPListItem.Leg
        Dim nTemp As UInt32
        Dim bFlags As Byte
        Dim iMax As Integer

        iMax = CInt(System.BitConverter.ToUInt32(data, ITEM_OFFSET)) - iStart - 1

        For i = 0 To iMax Step ITEM_INDEX_SIZE

            Application.DoEvents()
            If FlightPlanner.bAbort Then Exit For
            FlightPlanner.IncProgressBar_2(1)

            nPlan = New FPListItem

            With nPlan

                nIndex = System.BitConverter.ToInt32(data, i + 4) - iStart

                ' Stored as ACRefNo - 1, so 1 is added back.
                .ACRefNo = System.BitConverter.ToUInt16(data, nIndex + FP_ACREFNO) + 1
                GetStringFromBytes(.ACReg, data, nIndex + FP_ACREG, -1)
                .Level = data(nIndex + FP_LEVEL)
                bFlags = data(nIndex + FP_OTHERDATA)
                ' Example: a flag byte of 14 gives repeat code 14 And 7 = 6 (1440 minutes), and
                ' because 14 And 8 is nonzero the plan is IFR.
                iRepeat = bFlags And LEG_REPEAT_MASK
                .Repeat = nRepeat_M(iRepeat)
                If (bFlags And LEG_IFR_VFR_MASK) > 0 Then .IFR = 1 Else .IFR = 0

                nLegPtr = nIndex + FP_LEGS_START
                ' nn is the last byte of the record, so legs are read while a leg still starts
                ' inside it. Example: an FS9 record of length 58 has legs at +22, +34 and +46, and
                ' the loop stops at +58.
                nn = nIndex + System.BitConverter.ToInt32(data, nIndex + FP_RECLEN) - 1

                Do While nLegPtr < nn

                    nLeg = New FPListItem.Leg

                    bFlags = data(nLegPtr + nLeg_Flags)
                    If (bFlags And LEG_USEFN_MASK) > 0 Then nLeg.UseFN = 1 Else nLeg.UseFN = 0
                    nLeg.TNG = (bFlags And LEG_TNG_MASK) > 0

                    GetStringFromBytes(nLeg.Dest_ICAO, data, nLegPtr + nLeg_Dest, 4)

                    ' The 3-byte field is rebuilt from its third byte shifted up 16 plus the first
                    ' two bytes. Example: 126302 Mod 1024 gives altitude 350, and 126302 \ 1024
                    ' gives flight number 123.
                    nTemp = CType(data(nLegPtr + nLeg_Alt_FN + 2), UInt32)
                    nTemp <<= 16
                    nTemp += CType(System.BitConverter.ToUInt16(data, nLegPtr + nLeg_Alt_FN), UInt32)
                    nLeg.Alt = CInt(nTemp Mod LEG_ALT_FN_DIV)
                    nLeg.FN = CInt(nTemp \ LEG_ALT_FN_DIV)

                    ' FSX stores 4-byte times and FS9 2-byte times; DecodeAITime checks bFSX again
                    ' to pick the matching decoding.
                    If bFSX Then
                        nLeg.DepTime = DecodeAITime(System.BitConverter.ToUInt32(data, nLegPtr + nLeg_DepTime))
                        nLeg.ArrTime = DecodeAITime(System.BitConverter.ToUInt32(data, nLegPtr + nLeg_ArrTime))
                    Else
                        nLeg.DepTime = DecodeAITime(System.BitConverter.ToUInt16(data, nLegPtr + nLeg_DepTime))
                        nLeg.ArrTime = DecodeAITime(System.BitConverter.ToUInt16(data, nLegPtr + nLeg_ArrTime))
                    End If

                    ' An arrival earlier than the departure means the leg runs past the end of the
                    ' repeat period, so the period is added. Example with a 1440-minute repeat:
                    ' departure 1380 and arrival 60 give -1320 + 1440 = 120 minutes.
                    nLeg.Duration = nLeg.ArrTime - nLeg.DepTime
                    If nLeg.Duration < 0 Then nLeg.Duration += .Repeat

                    .Legs.Add(nLeg)

                    nLegPtr += nLeg_Size

                Loop

                .Valid = True
                listFP.Add(nPlan)

            End With

        Next

        FlightPlanner.CloseProgressBar_2("Flight Plans")

        Return ""

    End Function

    ''' <summary>
    ''' Builds airports, aircraft and plans in that order, each section starting right after the
    ''' previous one so its absolute offset is known, and writes an index record for each. Then it
    ''' builds the sector tables. Returns False when a section comes out empty, on abort or on an
    ''' exception.
    ''' </summary>
    Public Function CompileTrafficFile(ByRef sTrafficPath As String, ByRef listFP As List(Of FPListItem), _
                                       ByRef listAP As List(Of APListItem), ByRef listAC As List(Of ACListItem), _
                                       bFSX_Flag As Boolean) As Boolean

        Dim bError As Boolean = False
        Dim fs As IO.FileStream = Nothing

        bFSX = bFSX_Flag

        Try

            ' We need to return an error if any section of the file cannot be properly compiled.

            CopyBytes(BGLHEADER_0, bHeader, 0, &H10)

            Dim j As Integer
            ' Clears the header up to the index count at 168; bHeader is module-level and would
            ' otherwise keep bytes from an earlier compile.
            For j = &H10 To &HA7
                bHeader(j) = 0
            Next

            ' Set after the clearing loop, which would otherwise erase them.
            bHeader(&H2E) = BGLHEADER_H2E
            CopyBytes(BGLHEADER_H76, bHeader, &H76, 4)
            bHeader(&H94) = BGLHEADER_H94
            ' The header announces four index records, one per section.
            CopyBytes(System.BitConverter.GetBytes(4), bHeader, BGLHEADER_INDEX_QTY, 4)

            Dim iOffset_Index As Integer = INDEX_START
            ' Section data starts right after the 252-byte header; each Compile function receives
            ' its absolute start so it can write absolute offsets into its item table.
            Dim iOffset_Data As Integer = BGLHEADER_SIZE
            Dim nSizeOf_AP As Integer, nSizeOf_AC As Integer, nSizeOf_FP As Integer
            Dim nSizeOf As Integer
            Dim iDataID As Integer
            Dim nCount As Integer

            ' Airports
            nSizeOf_AP = CompileAirports(listAP, iOffset_Data)
            ' An empty airport section ends the compile; Return inside Try still runs Finally,
            ' where fs is still Nothing because the file has not been created.
            If nSizeOf_AP = 0 OrElse FlightPlanner.bAbort Then
                Return False
            Else
                ' The count includes the dummy entry CompileAirports may have inserted into
                ' listAP.
                MakeIndexRecord(DATA_ID_AP, AP_SIZE, listAP.Count, iOffset_Index, iOffset_Data)

                iOffset_Index += INDEX_RECSIZE
                iOffset_Data += nSizeOf_AP
            End If

            ' Aircraft
            nSizeOf_AC = CompileAircraft(listAC, iOffset_Data)
            If nSizeOf_AC = 0 OrElse FlightPlanner.bAbort Then
                Return False
            Else
                ' Aircraft records vary in length, so 0 is given as the record size.
                MakeIndexRecord(DATA_ID_AC, 0, listAC.Count, iOffset_Index, iOffset_Data)

                iOffset_Index += INDEX_RECSIZE
                iOffset_Data += nSizeOf_AC
            End If

            ' Flight Plans
            nSizeOf_FP = CompileFlightPlans(listFP, iOffset_Data)
            If nSizeOf_FP = 0 Then
                Return False
            Else
                If bFSX Then
                    iDataID = DATA_ID_FP_FSX
                Else
                    iDataID = DATA_ID_FP_FS9
                End If
                ' nFPs, not listFP.Count, because plans with a negative ACRefNo are left out.
                MakeIndexRecord(iDataID, 0, nFPs, iOffset_Index, iOffset_Data)

                iOffset_Index += INDEX_RECSIZE
                iOffset_Data += nSizeOf_FP
            End If

            ' Sector Tables
            CompileSectorTables(listFP, listAP, listAC, iOffset_Data)
            ' No saved crossing at all ends the compile before the file is created.
            If nSCs = 0 OrElse FlightPlanner.bAbort Then
                Return False
            Else
                ' The sector section's item count is the number of sectors, not the number of
                ' crossings.
                If bFSX Then
                    iDataID = DATA_ID_SC_FSX
                    nCount = listSC_FSX.Count
                Else
                    iDataID = DATA_ID_SC_FS9
                    nCount = listSC_FS9.Count
                End If
                MakeIndexRecord(iDataID, 0, nCount, iOffset_Index, iOffset_Data)
            End If

            ' The file is created only now, so any failure above leaves an existing file
            ' unchanged.
            Dim fiTraffic As New IO.FileInfo(sTrafficPath)
            fs = fiTraffic.Create
            fs.Write(bHeader, 0, BGLHEADER_SIZE)
            fs.Write(bAP, 0, nSizeOf_AP)
            fs.Write(bAC, 0, nSizeOf_AC)
            fs.Write(bFP, 0, nSizeOf_FP)

            ' The written buffers are shrunk to one element to free their memory before the sector
            ' tables are built.
            ReDim bAP(0)
            ReDim bAC(0)
            ReDim bFP(0)

            ' Sector Index
            nSizeOf = MakeSectorIndex(fs.Position)
            ' MakeSectorIndex receives the current file position, which is exactly where its index
            ' will be written, so its offsets are absolute. It also removes duplicate crossings,
            ' so it must run before MakeSectorCrossingTable.
            If FlightPlanner.bAbort Then Return False
            fs.Write(bSC, 0, nSizeOf)
            ' Sector Crossings
            nSizeOf = MakeSectorCrossingTable()
            If FlightPlanner.bAbort Then Return False
            ' The crossing table follows the index directly, matching the offsets MakeSectorIndex
            ' computed.
            fs.Write(bSC, 0, nSizeOf)

        Catch ex As Exception

            MsgBox("Unable to save traffic file  """ & sTrafficPath & """." & ControlChars.CrLf & ex.Message)
            bError = True

        Finally

            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If

        End Try

        Return Not (bError Or FlightPlanner.bAbort)

    End Function

    ''' <summary>
    ''' Fills bAP with one 8-byte item per airport followed by 16-byte data records in the same
    ''' order, and returns the combined size. Example: 3 airports give 24 item bytes and 48 data
    ''' bytes, so it returns 72.
    ''' </summary>
    Private Function CompileAirports(ByRef listAP As List(Of APListItem), ByVal nOffset As Integer) As Integer

        FlightPlanner.NewProgressBar_2(listAP.Count, "Compiling Airports", "Airports")

        Dim nAirport As APListItem
        If Not FlightPlanner.bCompileRaw Then
            nAirport = New APListItem
            nAirport.ICAO = DUMMY_AP_FILEITEM_ICAO
            listAP.Insert(0, nAirport)
        End If

        ' Now sort by ICAO
        listAP.Sort(New Compare_ICAO_Reverse)

        Dim nIndex As Integer
        Dim i As Integer, j As Integer
        Dim iPtr As Integer = 0
        Dim nCount As Integer = listAP.Count

        ' 24 bytes per airport (8 item and 16 data); the one extra element from ReDim's upper
        ' bound is not used.
        ReDim bAP(nCount * 24)

        ' nIndex starts at the first data record, just after all the items.
        nIndex = nCount * ITEM_INDEX_SIZE

        For i = 0 To nCount - 1

            Application.DoEvents()
            If FlightPlanner.bAbort Then Exit For
            FlightPlanner.IncProgressBar_2(1)

            nAirport = listAP(i)

            ' Index Record starts here

            CopyBytes(GetBytesFromString(nAirport.ICAO.ToUpper), bAP, iPtr, 4)
            ' Each item points at its data record by absolute file offset.
            CopyBytes(System.BitConverter.GetBytes(nOffset + nIndex), bAP, iPtr + ITEM_OFFSET, 4)

            ' The data record's ICAO is copied from the item just written, so both hold the same
            ' uppercase bytes; a shorter ICAO leaves the rest zero from the fresh buffer.
            For j = 0 To 3
                bAP(nIndex + AP_ICAO + j) = bAP(iPtr + j)
            Next

            ' Index Record ends here
            ' Data Record starts here

            CopyBytes(System.BitConverter.GetBytes(CLng(nAirport.Latitude / KLAT)), bAP, nIndex + AP_LAT, 4)
            CopyBytes(System.BitConverter.GetBytes(CLng(nAirport.Longitude / KLON)), bAP, nIndex + AP_LON, 4)

            ' Elevation is saved in two bytes.
            CopyBytes(System.BitConverter.GetBytes(nAirport.Elevation), bAP, nIndex + AP_ELEV, 2)

            ' Data Record ends here

            nIndex += AP_SIZE
            iPtr += ITEM_INDEX_SIZE

        Next

        FlightPlanner.CloseProgressBar_2("Airports")

        ' Return total number of bytes in all records
        Return nIndex

    End Function

    ''' <summary>
    ''' Fills bAC with one 8-byte item per aircraft, keyed by RefNo - 1, then variable-length data
    ''' records, and returns the total size. The buffer allows 19 bytes per aircraft (8 item, 10
    ''' header, 1 terminator) plus all title characters.
    ''' </summary>
    Private Function CompileAircraft(ByRef listAC As List(Of ACListItem), ByVal nOffset As Integer) As Integer

        FlightPlanner.NewProgressBar_2(listAC.Count, "Compiling Aircraft", "Aircraft")

        Dim nCraft As ACListItem
        Dim nCraftCount As Integer = listAC.Count
        Dim i As Integer
        Dim nCruise As Integer
        Dim iPtr As Integer = 0
        Dim iDataOffset As Integer
        Dim nTitleSize As Integer
        Dim nTotalTitleSize As Integer = 0
        Dim nIndex As Integer

        For i = 0 To nCraftCount - 1
            nTotalTitleSize += listAC(i).Title.Length
        Next

        ReDim bAC(nCraftCount * 19 + nTotalTitleSize)

        iDataOffset = nCraftCount * ITEM_INDEX_SIZE

        For i = 0 To nCraftCount - 1

            Application.DoEvents()
            If FlightPlanner.bAbort Then Exit For
            FlightPlanner.IncProgressBar_2(1)

            nCraft = listAC(i)
            nIndex = nCraft.RefNo - 1

            ' Index Record starts here

            CopyBytes(System.BitConverter.GetBytes(nIndex), bAC, iPtr, 4)
            CopyBytes(System.BitConverter.GetBytes(nOffset + iDataOffset), bAC, iPtr + ITEM_OFFSET, 4)

            ' Index Record ends here
            ' Data Record starts here

            nTitleSize = nCraft.Title.Length + 1

            CopyBytes(System.BitConverter.GetBytes(nIndex), bAC, iDataOffset + AC_REFNO, 4)

            nCruise = CInt(nCraft.Cruise)
            If Not FlightPlanner.bCompileRaw Then
                nCruise = nCruise \ 2
            End If
            ' The four cruise bytes cover offsets 8 to 11, and the title written next at 10
            ' overwrites the upper two, so the title must be written after the cruise.
            CopyBytes(System.BitConverter.GetBytes(nCruise), bAC, iDataOffset + AC_CRUISE, 4)
            ' CopyBytes copies only the title's characters; the terminating zero comes from the
            ' zeroed buffer.
            CopyBytes(GetBytesFromString(nCraft.Title & ""), bAC, iDataOffset + AC_TITLE, nTitleSize)

            ' Record length is 10 header bytes plus title plus terminator; a 5-character title
            ' gives 16.
            nTitleSize += AC_TITLE

            ' Now save size at start of record.
            CopyBytes(System.BitConverter.GetBytes(nTitleSize), bAC, iDataOffset + AC_RECSIZE, 2)

            ' Data Record ends here

            iDataOffset += nTitleSize
            iPtr += ITEM_INDEX_SIZE

        Next

        FlightPlanner.CloseProgressBar_2("Aircraft")

        ' Return total number of bytes in all records
        Return iDataOffset

    End Function

    ''' <summary>
    ''' Writes only plans with ACRefNo &gt;= 0, each keyed by a running reference that starts at
    ''' -nFPs - 1, with leg times encoded by EncodeAITime. Returns the total size. The buffer allows
    ''' 30 bytes per plan (8 item, 22 header) plus the legs.
    ''' </summary>
    Private Function CompileFlightPlans(ByRef listFP As List(Of FPListItem), _
                                        ByVal nOffset As Integer) As Integer

        FlightPlanner.NewProgressBar_2(listFP.Count, "Compiling Flight Plans", "Flight Plans")

        Dim nPlan As FPListItem
        Dim nPlanCount As Integer = listFP.Count
        nFPs = 0
        Dim nData_LegQty As Integer = 0
        Dim iDataOffset As Integer, iIndexOffset As Integer
        Dim nLeg As FPListItem.Leg
        Dim i As Integer, iRepeat As Integer
        Dim iLeg As Integer

        ' A counting pass sets nFPs and sizes the buffer before anything is written.
        For i = 0 To nPlanCount - 1
            If listFP(i).ACRefNo >= 0 Then
                nFPs += 1
                nData_LegQty += listFP(i).Legs.Count
            End If
        Next

        ' Must follow the setting of bFSX in CompileTrafficFile, since the leg size and time width
        ' come from it.
        SetLegOffsets()
        ReDim bFP(30 * nFPs + nData_LegQty * nLeg_Size)

        iIndexOffset = 0
        iDataOffset = nFPs * ITEM_INDEX_SIZE

        ' Example with 3 plans: references -4, -3 and -2. CompileSectorTables starts from the same
        ' value and skips the same plans, so its crossings refer to these exact numbers.
        Dim FPIndexSign As Integer = 0 - nFPs - 1

        For i = 0 To nPlanCount - 1

            Application.DoEvents()
            If FlightPlanner.bAbort Then Exit For
            FlightPlanner.IncProgressBar_2(1)

            nPlan = listFP(i)

            If nPlan.ACRefNo >= 0 Then

                ' Index Record starts here
                CopyBytes(System.BitConverter.GetBytes(FPIndexSign), bFP, iIndexOffset, 4)
                CopyBytes(System.BitConverter.GetBytes(nOffset + iDataOffset), bFP, iIndexOffset + 4, 4)

                ' Index Record ends here
                ' Data Record begins here

                For iRepeat = 0 To 7
                    If nPlan.Repeat = nRepeat_M(iRepeat) Then Exit For
                Next

                ' Record length is 22 header bytes plus the legs; 3 FS9 legs give 22 + 36 = 58.
                CopyBytes(System.BitConverter.GetBytes(FP_LEGS_START + nPlan.Legs.Count * nLeg_Size), _
                          bFP, iDataOffset + FP_RECLEN, 4)
                CopyBytes(System.BitConverter.GetBytes(FPIndexSign), bFP, iDataOffset + FP_FPREF, 4)
                CopyBytes(System.BitConverter.GetBytes(nPlan.ACRefNo - 1), bFP, iDataOffset + FP_ACREFNO, 4)

                ' A registration shorter than 8 characters is padded with zeros from the fresh
                ' buffer.
                CopyBytes(GetBytesFromString(nPlan.ACReg & ""), bFP, iDataOffset + FP_ACREG, 8)

                bFP(iDataOffset + FP_LEVEL) = CByte(nPlan.Level)
                ' The IFR bit goes to bit 4 and the repeat code to the low three bits.
                bFP(iDataOffset + FP_OTHERDATA) = CByte(((nPlan.IFR And &H1) << 4) + iRepeat)

                iDataOffset += FP_LEGS_START

                ' Now step through each leg to save it.
                ' nLeg_Size is 12 for FS9 or 16 for FSX.

                nData_LegQty = nPlan.Legs.Count
                For iLeg = 0 To nData_LegQty - 1

                    nLeg = nPlan.Legs(iLeg)
                    ' The arrival time is rebuilt as departure plus duration. A leg that runs past
                    ' the period end gives a time beyond the period, which EncodeAITime wraps with
                    ' its mask: 8191 for FS9, the 24-bit mask for FSX.
                    CopyBytes(System.BitConverter.GetBytes(EncodeAITime(nLeg.DepTime, iRepeat, nPlan.Repeat)), _
                            bFP, iDataOffset + nLeg_DepTime, nAITimeBytes)
                    CopyBytes(System.BitConverter.GetBytes(EncodeAITime(nLeg.DepTime + nLeg.Duration, iRepeat, _
                            nPlan.Repeat)), bFP, iDataOffset + nLeg_ArrTime, nAITimeBytes)
                    CopyBytes(GetBytesFromString(nLeg.Dest_ICAO), _
                              bFP, iDataOffset + nLeg_Dest, 4)
                    ' The flight number is shifted above the 10 altitude bits. Asked for 3 bytes
                    ' of a 4-byte array, CopyBytes copies all four, so the flag byte that follows
                    ' must be written afterwards.
                    CopyBytes(System.BitConverter.GetBytes((nLeg.FN << 10) + (nLeg.Alt And LEG_ALT_FN_DIV - 1)), _
                              bFP, iDataOffset + nLeg_Alt_FN, 3)
                    ' 1024 is chosen because removing all but the last 10 bits gets remainder when dividing by 1024

                    bFP(iDataOffset + nLeg_Flags) = CByte((nLeg.UseFN And LEG_USEFN_MASK) _
                                            + (CByte(nLeg.TNG) And LEG_TNG_MASK))

                    iDataOffset += nLeg_Size

                Next

                FPIndexSign += 1
                iIndexOffset += ITEM_INDEX_SIZE

            End If

        Next

        FlightPlanner.CloseProgressBar_2("Flight Plans")

        ' Return total number of bytes in all records
        Return iDataOffset

    End Function

    ''' <summary>
    ''' For each written plan, starts at the last leg's destination and follows each leg along its
    ''' great circle. It finds sector boundaries by stepping and then bisecting, estimates the time
    ''' each sector is entered, and saves a crossing per sector visited. The result is carried by
    ''' nSCs and the sector list; the return value is always True.
    ''' </summary>
    Private Function CompileSectorTables( _
ByRef listFP As List(Of FPListItem), _
ByRef listAP As List(Of APListItem), _
ByRef listAC As List(Of ACListItem), _
            ByVal nOffset As Integer) As Boolean
        ' Divides all currently selected flight plans into sector crossings at the
        ' cruise speed, then allocates each to the appropriate 'Sector'.

        Dim iACRefNo As Integer
        Dim nDist_Total As Double, nHeading As Double
        Dim nlat1 As Double, nlat As Double, nlon1 As Double, nlon As Double
        Dim nTime_First As UInt32, nTime_Entry As UInt32
        Dim bFlightEntered As Boolean, bFirstHaltSet As Boolean, bTestNeeded As Boolean
        Dim bFlightIsOrLeadsToSector As Boolean = True
        Dim iRepeat As Integer
        Dim nLeg As FPListItem.Leg
        Dim nPlan As FPListItem

        FlightPlanner.NewProgressBar_2(listFP.Count, "Compiling Sector Table", "Sector Table")

        ' GetAirportPosition binary-searches with Compare_ICAO, so the list is re-sorted here; bAP
        ' was already written in CompileAirports' order.
        listAP.Sort(New Compare_ICAO)

        nSCs = 0            ' = number of sector crossings

        If bFSX Then
            listSC_FSX = New List(Of SC_FSX)
        Else
            listSC_FS9 = New List(Of SC_FS9)
        End If

        Dim iAC As Integer
        Dim nCruise As Double, nPass_End As Double, nPass_Start As Double
        Dim nDist_Sec_Max As Double, nTestDist As Double
        Dim nLegDuration As Integer
        ' Same starting value and same ACRefNo filter as CompileFlightPlans, so FPIndexSign
        ' matches each plan's written reference.
        Dim FPIndexSign As Integer = 0 - nFPs - 1

        For Each nPlan In listFP

            Dim iLeg As Integer, nLegCount As Integer
            Dim nSector_Entry As UInt32
            Dim nSector_Next As UInt32
            Dim nSectorLast As UInt32
            Dim nSector0 As UInt32
            Dim nSectorCrossing0 As UInt32
            Dim nSectorCrossing As UInt32
            Dim nDepTime_Calc As UInt32
            Dim sFirstStop As String

            If nPlan.ACRefNo >= 0 Then

                Application.DoEvents()
                If FlightPlanner.bAbort Then Exit For
                FlightPlanner.IncProgressBar_2(1)

                iACRefNo = nPlan.ACRefNo
                ' 2 stays as the cruise when no aircraft has this RefNo.
                nPlan.Cruise = 2
                For iAC = 0 To listAC.Count - 1
                    If iACRefNo = listAC(iAC).RefNo Then
                        ' Cruise speed normalized to rad/minute.
                        nPlan.Cruise = listAC(iAC).Cruise / NM_PER_RAD / 60
                        Exit For
                    End If
                Next

                For iRepeat = 0 To 7
                    If nPlan.Repeat = nRepeat_M(iRepeat) Then Exit For
                Next

                nLegCount = nPlan.Legs.Count

                ' Plans repeat, so the first leg departs from the last leg's destination. An ICAO
                ' missing from listAP leaves nlat and nlon at their previous values.
                GetAirportPosition(nPlan.Legs(nLegCount - 1).Dest_ICAO, listAP, nlat, nlon)
                nSector0 = SectorFromPosition(nlat, nlon)
                nSectorCrossing0 = nSector0
                bTestNeeded = False
                bFlightEntered = False
                ' While True, the next sector entry found is kept as nTime_First, the moment the
                ' plan first leaves its starting sector.
                bFirstHaltSet = True

                For iLeg = 0 To nLegCount - 1

                    nLeg = nPlan.Legs(iLeg)
                    GetAirportPosition(nLeg.Dest_ICAO, listAP, nlat1, nlon1)
                    nSector_Entry = SectorFromPosition(nlat1, nlon1)
                    If nSector_Entry = nSector0 Then
                        ' Leg starts and ends in the same sector.
                        SaveSectorCrossing(nSector0, FPIndexSign, 0, 0)
                        ' bTestNeeded suppresses the save at the next boundary, because this
                        ' sector already has its zero-time crossing.
                        If iLeg = 0 Then bFirstHaltSet = False
                        bTestNeeded = True
                    Else

                        GreatCircle(nlat, nlon, nlat1, nlon1, nDist_Total, nHeading, True)
                        If nDist_Total = 0 Then
                            ' Shouldn't ever happen ...
                            Exit For
                        End If

                        ' 15 minutes are taken off each end of the leg, and the remaining time
                        ' covers nDist_Total, giving radians per minute. Example: 0.05 rad over a
                        ' 130-minute leg gives 0.05 / 100 = 0.0005.
                        nLegDuration = nLeg.Duration - 15 - 15
                        ' Touch-and-go legs, and legs no longer than the 30 minutes removed, use
                        ' the aircraft's cruise instead.
                        If nLeg.TNG Or nLegDuration <= 0 Then
                            nCruise = nPlan.Cruise
                        Else
                            nCruise = nDist_Total / nLegDuration
                        End If

                        nDist_Sec_Max = 0
                        nSectorLast = nSector0

                        Do Until nSectorLast = nSector_Entry

                            nPass_Start = nDist_Sec_Max
                            ' Steps along the path in fixed arcs of this length (radians), clipped
                            ' at the leg's end.
                            nPass_End = nPass_Start + 0.02181661564992912
                            If nPass_End > nDist_Total Then nPass_End = nDist_Total
                            nSector_Next = SectorFromDistAndHeading(nlat, nlon, nPass_End, nHeading)

                            ' A sector change within the step is narrowed by bisection until the
                            ' interval is shorter than the second constant. nPass_End then lies in
                            ' the next sector, and nSector_Next holds that sector.
                            If nSector_Next <> nSectorLast Then

                                Do While nPass_Start < nPass_End - 0.0002908882086657216
                                    nTestDist = (nPass_Start + nPass_End) / 2
                                    nSectorCrossing = SectorFromDistAndHeading(nlat, nlon, nTestDist, nHeading)
                                    If nSectorCrossing = nSectorLast Then
                                        nPass_Start = nTestDist
                                    Else
                                        nPass_End = nTestDist
                                        nSector_Next = nSectorCrossing
                                    End If
                                Loop

                                nSectorLast = nSector_Next
                                ' Entry time example: departure 600, nDist_Sec_Max 0.01 and
                                ' nCruise 0.0005 give 600 + 15 + 20 = 635 minutes before encoding.
                                nDist_Sec_Max = nPass_End

                                ' Sector entry time = departure time + 15 + distance / cruise speed
                                nDepTime_Calc = EncodeAITime(nLeg.DepTime + 15 + CInt(nDist_Sec_Max / nCruise), _
                                                             iRepeat, nPlan.Repeat)

                                ' The first entry found is kept so that the starting sector can be
                                ' closed after the last leg.
                                If bFirstHaltSet Then
                                    nTime_First = nDepTime_Calc
                                    bFlightEntered = True
                                    bFirstHaltSet = False
                                    If bFlightIsOrLeadsToSector Then
                                        sFirstStop = (nSectorLast >> 16) & "-" & (nSectorLast And 65535)
                                        sFirstStop = FlightPlanner.FormatTime(DecodeAITime(nDepTime_Calc), 0, 0, 0, _
                                                                        nPlan.Repeat, False)
                                    End If
                                ElseIf Not bTestNeeded Then
                                    ' Saves the sector just left, from its entry time to this exit
                                    ' time.
                                    SaveSectorCrossing(nSectorCrossing0, FPIndexSign, nTime_Entry, nDepTime_Calc)
                                End If
                                bTestNeeded = False
                                nTime_Entry = nDepTime_Calc
                                nSectorCrossing0 = nSectorLast

                            End If

                        Loop

                    End If

                    ' This is the destination airport of the leg: set values as start points for next leg
                    nSector0 = nSector_Entry
                    nlat = nlat1
                    nlon = nlon1

                Next

                ' After the last leg the plan is back in its starting sector, whose crossing runs
                ' from the last entry to nTime_First and so wraps over the period.
                If bFlightEntered And Not bTestNeeded Then
                    SaveSectorCrossing(nSector0, FPIndexSign, nTime_Entry, nTime_First)
                End If

                FPIndexSign += 1
            End If

        Next

        FlightPlanner.CloseProgressBar_2("Sector Table")

        Return True

    End Function

    ''' <summary>
    ''' Sorts each sector's crossings, drops repeated zero-time crossings of the same plan, and
    ''' writes one 8-byte index entry per sector (sector id, then the absolute offset of its
    ''' crossing record) into bSC. Returns the index length, or 0 on abort.
    ''' </summary>
    Private Function MakeSectorIndex(ByVal nOffset As Long) As Integer

        Dim i As Integer, iOffset As Integer = 0
        Dim nData_Items As Integer
        Dim nData_Startoffset As Integer
        Dim nData_Length As Integer
        Dim nSC As Integer

        If bFSX Then
            FlightPlanner.NewProgressBar_2(listSC_FSX.Count, "Building Sector Table Index", "Sector Index")
            nData_Items = listSC_FSX.Count
            nData_Length = nData_Items * 8
            ' Crossing records start right after this index. FSX example: 10 sectors at file
            ' position 5000 give an 80-byte index, so the first record is at 5080; if it holds 3
            ' crossings it takes 8 + 36 bytes, putting the next at 5124.
            nData_Startoffset = CInt(nOffset) + nData_Length
            ReDim bSC(nData_Length)

            For i = 0 To nData_Items - 1

                Application.DoEvents()
                If FlightPlanner.bAbort Then Return 0
                FlightPlanner.IncProgressBar_2(1)

                listSC_FSX(i).Crossings.Sort(New Compare_Entry_FSX)
                nSC = 1
                ' Scanning stops at the first crossing with a nonzero entry time; within the run
                ' before it, a crossing whose FPRef equals the previous one is removed.
                Do While nSC < listSC_FSX(i).Crossings.Count
                    ' Remove repeated zero-time crossings of the same flight plan.
                    If listSC_FSX(i).Crossings(nSC).Time_Entry <> 0 Then Exit Do
                    If listSC_FSX(i).Crossings(nSC).FPRef = listSC_FSX(i).Crossings(nSC - 1).FPRef Then
                        listSC_FSX(i).Crossings.RemoveAt(nSC)
                        ' nSCs follows the removals so MakeSectorCrossingTable can size bSC
                        ' correctly.
                        nSCs -= 1
                    Else
                        nSC += 1
                    End If
                Loop

                CopyBytes(System.BitConverter.GetBytes(listSC_FSX(i).Sector), bSC, iOffset, 4)
                CopyBytes(System.BitConverter.GetBytes(nData_Startoffset), bSC, iOffset + 4, 4)

                iOffset += 8

                ' Offsets use the counts after removal, so they match the records
                ' MakeSectorCrossingTable writes.
                nData_Startoffset += 8 + listSC_FSX(i).Crossings.Count * 12

            Next
        Else
            FlightPlanner.NewProgressBar_2(listSC_FS9.Count, "Building Sector Table Index", "Sector Index")
            nData_Items = listSC_FS9.Count
            nData_Length = nData_Items * 8
            nData_Startoffset = CInt(nOffset) + nData_Length
            ReDim bSC(nData_Length)

            For i = 0 To nData_Items - 1

                Application.DoEvents()
                If FlightPlanner.bAbort Then Return 0
                FlightPlanner.IncProgressBar_2(1)

                listSC_FS9(i).Crossings.Sort(New Compare_Entry_FS9)
                nSC = 1

                Do While nSC < listSC_FS9(i).Crossings.Count
                    ' Remove repeated zero-time crossings of the same flight plan.
                    If CInt(listSC_FS9(i).Crossings(nSC).Time_Entry) <> 0 Then Exit Do
                    If listSC_FS9(i).Crossings(nSC).FPRef = listSC_FS9(i).Crossings(nSC - 1).FPRef Then
                        listSC_FS9(i).Crossings.RemoveAt(nSC)
                        nSCs -= 1
                    Else
                        nSC += 1
                    End If
                Loop

                CopyBytes(System.BitConverter.GetBytes(listSC_FS9(i).Sector), bSC, iOffset, 4)
                CopyBytes(System.BitConverter.GetBytes(nData_Startoffset), bSC, iOffset + 4, 4)

                iOffset += 8

                nData_Startoffset += 8 + listSC_FS9(i).Crossings.Count * 8

            Next
        End If

        FlightPlanner.CloseProgressBar_2("Sector Index")

        Return iOffset

    End Function

    ''' <summary>
    ''' Writes one record per sector, in the same order as the index: length, sector id, then the
    ''' crossings. bSC is reused and grown only when too small, which is possible because
    ''' CompileTrafficFile has already written the index from it. Returns the bytes written, or 0 on
    ''' abort.
    ''' </summary>
    Private Function MakeSectorCrossingTable() As Integer

        Dim nSC_FS9 As SC_FS9.Crossing
        Dim nSC_FSX As SC_FSX.Crossing
        Dim i As Integer
        Dim iOffset As Integer = 0
        Dim j As Integer
        Dim nData_Items As Integer
        Dim nCrossingCount As Integer
        Dim nData_Length As Integer

        If bFSX Then

            FlightPlanner.NewProgressBar_2(listSC_FSX.Count, "Building Sector Crossings Table", "Sector Crossings")

            nData_Items = listSC_FSX.Count
            nData_Length = nData_Items * 8 + nSCs * 12
            If UBound(bSC) < nData_Length Then
                ReDim bSC(nData_Length)
            End If

            For i = 0 To nData_Items - 1

                Application.DoEvents()
                If FlightPlanner.bAbort Then Return 0
                FlightPlanner.IncProgressBar_2(1)

                ' Length of record, then Sector ID
                nCrossingCount = listSC_FSX(i).Crossings.Count

                ' The length includes the 8-byte header; 3 FSX crossings give 44.
                CopyBytes(System.BitConverter.GetBytes(nCrossingCount * 12 + 8), bSC, iOffset, 4)
                CopyBytes(System.BitConverter.GetBytes(listSC_FSX(i).Sector), bSC, iOffset + 4, 4)
                iOffset += 8

                For j = 0 To nCrossingCount - 1
                    nSC_FSX = listSC_FSX(i).Crossings(j)
                    CopyBytes(System.BitConverter.GetBytes(nSC_FSX.FPRef), bSC, iOffset, 4)
                    CopyBytes(System.BitConverter.GetBytes(nSC_FSX.Time_Entry), bSC, iOffset + 4, 4)
                    CopyBytes(System.BitConverter.GetBytes(nSC_FSX.Time_Exit), bSC, iOffset + 8, 4)
                    iOffset += 12
                Next

            Next

        Else

            FlightPlanner.NewProgressBar_2(listSC_FS9.Count, "Building Sector Crossings Table", "Sector Crossings")

            nData_Items = listSC_FS9.Count
            nData_Length = nData_Items * 8 + nSCs * 8
            If UBound(bSC) < nData_Length Then ReDim bSC(nData_Length)

            For i = 0 To nData_Items - 1

                Application.DoEvents()
                If FlightPlanner.bAbort Then Return 0
                FlightPlanner.IncProgressBar_2(1)

                ' Length of record, then Sector ID
                nCrossingCount = listSC_FS9(i).Crossings.Count

                CopyBytes(System.BitConverter.GetBytes(nCrossingCount * 8 + 8), bSC, iOffset, 4)
                CopyBytes(System.BitConverter.GetBytes(listSC_FS9(i).Sector), bSC, iOffset + 4, 4)
                iOffset += 8

                For j = 0 To nCrossingCount - 1
                    nSC_FS9 = listSC_FS9(i).Crossings(j)
                    CopyBytes(System.BitConverter.GetBytes(nSC_FS9.FPRef), bSC, iOffset, 4)
                    ' FS9 entry and exit times take 2 bytes each.
                    CopyBytes(System.BitConverter.GetBytes(nSC_FS9.Time_Entry), bSC, iOffset + 4, 2)
                    CopyBytes(System.BitConverter.GetBytes(nSC_FS9.Time_Exit), bSC, iOffset + 6, 2)
                    iOffset += 8
                Next

            Next

        End If

        FlightPlanner.CloseProgressBar_2("Sector Crossings")

        Return iOffset

    End Function

    ''' <summary>
    ''' Looks for an aircraft title by exact, case-sensitive match, assuming the aircraft section is
    ''' described by the second index record. Returns True at the first match.
    ''' </summary>
    Friend Function FindACInTrafficFile(ByRef sTrafficPath As String, ByRef sTitle As String) As Boolean

        Dim bHeader(BGLHEADER_SIZE - 1) As Byte
        Dim bData(1000) As Byte
        Dim nLength As Integer, nOffset As Integer
        Dim nIndexStart As Integer, nDataStart As Integer
        Dim i As Integer
        Dim s As String = ""

        nOffset = INDEX_START

        Dim fiTraffic As New IO.FileInfo(sTrafficPath)
        Dim fs As IO.FileStream = fiTraffic.OpenRead

        Try

            fs.Read(bHeader, 0, BGLHEADER_SIZE)

            ' Index record for Aircraft data is 2nd to appear
            nOffset = 192
            ' 192 is 172 + 20, the second index record. The next record's data offset minus this
            ' one gives the aircraft section length, which nDataStart holds until the loop reuses
            ' the name.
            nIndexStart = CInt(System.BitConverter.ToUInt32(bHeader, nOffset + DATA_OFFSET))
            nOffset += INDEX_RECSIZE
            nDataStart = CInt(System.BitConverter.ToUInt32(bHeader, nOffset + DATA_OFFSET)) - nIndexStart
            ' Section bounds lying outside the file raise an error before anything is read.
            If nIndexStart > fs.Length OrElse nDataStart < 0 OrElse nDataStart > fs.Length - nIndexStart Then
                Throw New IO.InvalidDataException("Aircraft data in """ & sTrafficPath & """ lies outside the file.")
            End If
            If nDataStart > UBound(bData) Then ReDim bData(nDataStart - 1)
            fs.Position = nIndexStart
            fs.Read(bData, 0, nDataStart)

            nLength = CInt(System.BitConverter.ToUInt32(bData, ITEM_OFFSET)) - nIndexStart - 1

            For i = 0 To nLength Step ITEM_INDEX_SIZE

                nDataStart = System.BitConverter.ToInt32(bData, i + 4) - nIndexStart
                GetStringFromBytes(s, bData, nDataStart + AC_TITLE, -1)
                If sTitle = s Then Return True

            Next

        Finally

            ' Runs on the early Return True as well, since it sits in Finally.
            fs.Close()
            fs.Dispose()

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Compares the first 16 bytes with BGLHEADER_0, then the type field of the first three index
    ''' records: 0xB8 = 172 + 12, 0xCC = 192 + 12 and 0xE0 = 212 + 12. With bFS9Only the third must
    ''' be 3.
    ''' </summary>
    Private Function CheckTrafficFile(ByRef header() As Byte, ByVal bFS9Only As Boolean) As Boolean
        Dim i As Integer

        For i = 0 To UBound(BGLHEADER_0)
            If header(i) <> BGLHEADER_0(i) Then Exit For
        Next

        ' i passes UBound only when the loop ran to the end without a mismatch, leaving it at 16.
        If i > UBound(BGLHEADER_0) AndAlso header(&HB8) = 1 AndAlso _
                header(&HCC) = 2 AndAlso _
                (header(&HE0) = 3 Or (Not bFS9Only AndAlso header(&HE0) = 5)) Then
            Return True
        End If

        Return False

    End Function

    Public Function IsTrafficFile(ByVal sPath As String, ByVal bFS9Only As Boolean) As Boolean

        Dim bHeader(BGLHEADER_SIZE) As Byte

        Dim fiTraffic As New IO.FileInfo(sPath)
        Dim fs As IO.FileStream = fiTraffic.OpenRead

        ' 225 bytes reach offset 224 (0xE0), the last byte CheckTrafficFile reads; a shorter file
        ' leaves the remaining bytes zero, so the check fails.
        fs.Read(bHeader, 0, 225)
        fs.Close()
        fs.Dispose()

        Return CheckTrafficFile(bHeader, bFS9Only)

    End Function

    ''' <summary>
    ''' Copies from the start of bSource to bDest at nOffset. When nBytes is below UBound(bSource),
    ''' exactly nBytes are copied; otherwise all of bSource is. Example: 4 of an 8-byte array gives
    ''' 4, 2 of a 4-byte array gives 2, but 3 of a 4-byte array gives 4. The second loop starts past
    ''' nLast and writes nothing.
    ''' </summary>
    Private Sub CopyBytes(ByVal bSource() As Byte, ByRef bDest() As Byte, ByVal nOffset As Integer, ByVal nBytes As Integer)
        Dim j As Integer
        Dim nLast As Integer = UBound(bSource)

        If nBytes < nLast Then nLast = nBytes - 1

        For j = 0 To nLast
            bDest(nOffset + j) = bSource(j)
        Next

        For j = j To nLast
            bDest(nOffset + j) = 0
        Next

    End Sub

    ''' <summary>
    ''' ASCIIEncoding turns characters outside ASCII into '?'.
    ''' </summary>
    Private Function GetBytesFromString(ByRef sString As String) As Byte()
        Dim nEncoding As New System.Text.ASCIIEncoding()
        Return nEncoding.GetBytes(sString)
    End Function

    ''' <summary>
    ''' A count of 4 stops after four characters even without a zero byte, as ICAO fields need; with
    ''' -1 the count never reaches 0.
    ''' </summary>
    Private Sub GetStringFromBytes(ByRef sString As String, ByRef aByte() As Byte, ByVal iChr As Integer, ByVal nChr As Integer)
        ' if nChr is negative, read until a zero byte is found
        sString = ""

        Do Until aByte(iChr) = 0
            sString &= Chr(aByte(iChr))
            nChr -= 1
            If nChr = 0 Then Exit Sub
            iChr += 1
        Loop

        sString &= ""

    End Sub

    ''' <summary>
    ''' Turns minutes within the plan's repeat period into a file time: FS9 uses a 13-bit fraction
    ''' of the period under a 3-bit repeat code, and FSX a 24-bit fraction under the code in the top
    ''' byte.
    ''' </summary>
    Private Function EncodeAITime(ByVal nTime As Integer, ByVal iRepeat As Integer, ByVal nRepeat As Integer) As UInt32
        If bFSX Then
            If iRepeat = 7 Then
                nTime -= 1440
                If nTime < 0 Then nTime += 10080
            End If
            ' FSX example: 720 minutes with code 6 (1440) gives 720 / 1440 * 16777216 = 8388608,
            ' plus 6 << 24, so 109051904.
            Return CUInt((iRepeat << 24) + (CUInt(nTime / nRepeat * BIT_24) And (BIT_24 - 1)))
        Else
            Dim nMinutes As Integer, nNewRepeat As Integer
            Dim nCheck As Integer
            nMinutes = nTime
            Do
                ' Searches for the smallest fraction that decodes back to at least nTime. Example:
                ' 100 minutes with period 1440 first gives 568, which decodes to 99, so 101 is
                ' tried and gives 574, which decodes to 100; the result is (6 << 13) + 574 =
                ' 49726.
                nNewRepeat = nMinutes * 8192 \ nRepeat
                nCheck = nNewRepeat * nRepeat \ 8192
                If nCheck >= nTime Then Exit Do
                nMinutes += 1
            Loop
            Return CUInt((iRepeat << 13) + (nNewRepeat And 8191))
        End If

    End Function

    ''' <summary>
    ''' Reverses EncodeAITime, taking the repeat code from the stored value itself. FS9 example:
    ''' 49726 &gt;&gt; 13 = 6, and 574 * 1440 \ 8192 = 100 minutes.
    ''' </summary>
    Private Function DecodeAITime(ByVal time As UInt32) As Integer
        Dim iRepeat As Integer
        If bFSX Then
            iRepeat = CInt(time >> 24)
            ' The weekly code's 1440-minute shift applied by EncodeAITime is undone here, wrapping
            ' at 10080.
            Dim nTime As Integer = CInt((time And &HFFFFFF) / BIT_24 * nRepeat_M(iRepeat))
            If iRepeat = 7 Then
                nTime += 1440
                If nTime >= 10080 Then nTime -= 10080
            End If
            Return nTime
        Else
            iRepeat = CInt(time >> 13)
            Return CInt((time And &H1FFF) * nRepeat_M(iRepeat) \ 8192)
        End If

    End Function

    ''' <summary>
    ''' Writes one 20-byte index record into bHeader at nOffset_Index.
    ''' </summary>
    Private Sub MakeIndexRecord(ByVal nID As Integer, ByVal nSize As Integer, ByVal nQty As Integer, _
                                ByVal nOffset_Index As Integer, ByVal nOffset_Data As Integer)
        CopyBytes(System.BitConverter.GetBytes(nID), bHeader, nOffset_Index + DATA_ID, 4)
        CopyBytes(System.BitConverter.GetBytes(nSize), bHeader, nOffset_Index + DATA_RECSIZE, 4)
        CopyBytes(System.BitConverter.GetBytes(nQty), bHeader, nOffset_Index + INDEX_QTY, 4)
        CopyBytes(System.BitConverter.GetBytes(nOffset_Data), bHeader, nOffset_Index + DATA_OFFSET, 4)
        CopyBytes(System.BitConverter.GetBytes(1), bHeader, nOffset_Index + DATA_UNKNOWN, 4)
    End Sub

    ''' <summary>
    ''' Requires listAP sorted with Compare_ICAO. When the ICAO is not found, returns False and
    ''' leaves nLat and nLon unchanged.
    ''' </summary>
    Private Function GetAirportPosition(ByVal sICAO As String, _
                                        ByRef listAP As List(Of APListItem), _
                                        ByRef nLat As Double, ByRef nLon As Double) As Boolean
        Dim i As Integer
        Dim nAP As APListItem

        nAP = New APListItem
        nAP.ICAO = sICAO
        i = listAP.BinarySearch(nAP, New Compare_ICAO)

        If i >= 0 Then
            nLat = listAP(i).Latitude
            nLon = listAP(i).Longitude
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Example: latitude 0.5 and longitude 1 give Fix(1.0708 * 81.487) = 87 and Fix(4.1416 *
    ''' 61.115) = 253, so the sector is 87 * 65536 + 253 = 5701885.
    ''' </summary>
    Friend Function SectorFromPosition(ByRef nLat As Double, ByRef nLon As Double) As UInt32
        ' North-south sector index in the upper 16 bits, east-west sector index in the lower 16 bits.
        ' Note purpose of Fix is to remove decimals, to avoid loss of precision later, not to
        ' ensure integer division
        Return (CUInt(Fix((HALF_PI - nLat) * SECTORS_PER_RAD_NS)) << 16) + _
               CUShort(Fix((Math.PI + nLon) * SECTORS_PER_RAD_EW))
    End Function

    ''' <summary>
    ''' Finds the point reached from nLat and nLon after travelling nDist radians of arc on heading
    ''' nHeading, then returns its sector with the same formula as SectorFromPosition. The Asin
    ''' argument is clamped so rounding cannot push it outside -1 to 1.
    ''' </summary>
    Private Function SectorFromDistAndHeading(ByRef nLat As Double, ByRef nLon As Double, _
                                              ByRef nDist As Double, ByRef nHeading As Double) As UInt32

        Dim nModLat As Double, nModLon As Double, nDMod As Double
        Dim nSinLat As Double, nCosLat As Double, nSinDist As Double, nCosDist As Double
        nSinLat = Math.Sin(nLat)
        nCosLat = Math.Cos(nLat)
        nSinDist = Math.Sin(nDist)
        nCosDist = Math.Cos(nDist)
        nDMod = nSinLat * nCosDist + nCosLat * nSinDist * Math.Cos(nHeading)
        If nDMod > 1 Then
            nDMod = 1
        ElseIf nDMod < -1 Then
            nDMod = -1
        End If
        nModLat = Math.Asin(nDMod)
        nDMod = Math.Atan2(Math.Sin(nHeading) * nSinDist * nCosLat, nCosDist - nSinLat * Math.Sin(nModLat))
        ' Example: longitude 0.5 with no change gives IEEERemainder(3.64, 6.28) = -2.64, minus pi
        ' -5.78, which the check below raises by 2 pi back to 0.5.
        nModLon = Math.IEEERemainder(nLon + nDMod + Math.PI, TWO_PI) - Math.PI
        If nModLon > Math.PI Then
            nModLon -= TWO_PI
        ElseIf nModLon < -Math.PI Then
            nModLon += TWO_PI
        End If

        ' North-south sector index in the upper 16 bits, east-west sector index in the lower 16 bits.
        Return (CUInt(Fix((HALF_PI - nModLat) * SECTORS_PER_RAD_NS)) << 16) + _
            CUShort(Fix((Math.PI + nModLon) * SECTORS_PER_RAD_EW))

    End Function

    ''' <summary>
    ''' Adds one crossing to the sector's record, creating the record in sorted position when it is
    ''' new. Returns False when nothing is saved.
    ''' </summary>
    Private Function SaveSectorCrossing(ByVal nSector As UInt32, ByVal nFPRef As Integer, ByVal nTime_Entry As UInt32, ByVal nTime_Exit As UInt32) As Boolean
        Dim nSC_FS9 As SC_FS9.Crossing
        Dim nSC_FSX As SC_FSX.Crossing
        Dim iSC As Integer
        Dim nFindSector As SC_FS9 = New SC_FS9()
        Dim nNewSector As SC_FS9
        Dim nFindSector_FSX As SC_FSX = New SC_FSX()

        ' Equal entry and exit times are accepted only when both are 0, the marker for a leg that
        ' stays in one sector.
        If nTime_Entry <> nTime_Exit OrElse nTime_Entry = 0 Then

            If bFSX Then
                nSC_FSX = New SC_FSX.Crossing(nFPRef)
                With nSC_FSX
                    .FPRef = nFPRef
                    .Time_Entry = nTime_Entry
                    .Time_Exit = nTime_Exit
                End With
                nFindSector_FSX.Sector = nSector
                iSC = listSC_FSX.BinarySearch(nFindSector_FSX, New Compare_Sector_FSX)

                If iSC < 0 Then
                    ' Add empty record then fill
                    Dim nSC As New SC_FSX()
                    nSC.Sector = nSector
                    nSC.Crossings.Add(nSC_FSX)
                    ' BinarySearch returns the complement of the insertion point when the sector
                    ' is absent; -3 inserts at 2, keeping the list sorted.
                    listSC_FSX.Insert(0 - iSC - 1, nSC)
                Else
                    ' Just add this one
                    listSC_FSX(iSC).Crossings.Add(nSC_FSX)
                End If

            Else
                nSC_FS9 = New SC_FS9.Crossing(nFPRef)
                With nSC_FS9
                    .FPRef = nFPRef
                    .Time_Entry = CType(nTime_Entry, UInt16)
                    .Time_Exit = CType(nTime_Exit, UInt16)
                End With
                nFindSector.Sector = nSector
                iSC = listSC_FS9.BinarySearch(nFindSector, New Compare_Sector_FS9)

                If iSC < 0 Then
                    ' Add empty record then fill
                    nNewSector = New SC_FS9()
                    nNewSector.Sector = nSector
                    nNewSector.Crossings.Add(nSC_FS9)
                    listSC_FS9.Insert(0 - iSC - 1, nNewSector)
                Else
                    ' Just add this one
                    listSC_FS9(iSC).Crossings.Add(nSC_FS9)
                End If
            End If

            nSCs += 1

            Return True

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Gives the arc distance in radians by the spherical law of cosines and, when bHeading is set,
    ''' the initial heading. Each cosine is clamped to -1 to 1 so rounding cannot make Acos fail.
    ''' </summary>
    Public Sub GreatCircle(ByVal Lat_Orig As Double, ByVal Lon_Orig As Double, _
                            ByVal Lat_Dest As Double, ByVal Lon_Dest As Double, _
                            ByRef nDistance As Double, ByRef nHeading As Double, ByVal bHeading As Boolean)

        Dim sin_lat0 As Double, sin_lat2 As Double
        Dim cos_lat0 As Double, cos_lat2 As Double

        Dim Dif_Long As Double = Lon_Dest - Lon_Orig

        sin_lat0 = Math.Sin(Lat_Orig)
        sin_lat2 = Math.Sin(Lat_Dest)
        cos_lat0 = Math.Cos(Lat_Orig)
        cos_lat2 = Math.Cos(Lat_Dest)

        Dim c As Double = sin_lat0 * sin_lat2 + cos_lat0 * cos_lat2 * Math.Cos(-Dif_Long)

        If c > 1 Then
            c = 1
        ElseIf c < -1 Then
            c = -1
        End If

        nDistance = Math.Acos(c)

        If bHeading Then

            ' Near a pole, where cos(latitude) is under 0.00001, the heading formula would divide
            ' by almost zero, so a fixed heading is used: pi for positive latitude, 2 pi
            ' otherwise.
            If cos_lat0 < 0.00001 Then
                If Lat_Orig > 0 Then nHeading = Math.PI Else nHeading = TWO_PI

            Else
                c = (sin_lat2 - sin_lat0 * Math.Cos(nDistance)) / (Math.Sin(nDistance) * cos_lat0)
                If c > 1 Then
                    c = 1
                ElseIf c < -1 Then
                    c = -1
                End If
                nHeading = Math.Acos(c)
                ' Acos returns only 0 to pi; when sin(-Dif_Long) is not negative, the heading is
                ' taken from the other half as 2 pi minus it.
                If Math.Sin(-Dif_Long) >= 0 Then nHeading = TWO_PI - nHeading

            End If

        End If

    End Sub

    ''' <summary>
    ''' Lays out a leg as departure time, arrival time, 4-byte ICAO, 3-byte altitude/flight number
    ''' and a flag byte. FS9 uses 2-byte times (offsets 0, 2, 4, 8, 11; 12 bytes), and FSX 4-byte
    ''' times (0, 4, 8, 12, 15; 16 bytes).
    ''' </summary>
    Private Sub SetLegOffsets()
        If bFSX Then
            nLeg_Size = 16
            nAITimeBytes = 4
        Else
            nLeg_Size = 12
            nAITimeBytes = 2
        End If
        nLeg_DepTime = 0
        nLeg_ArrTime = nAITimeBytes
        nLeg_Dest = nLeg_ArrTime + nAITimeBytes
        nLeg_Alt_FN = nLeg_Dest + 4
        nLeg_Flags = nLeg_Alt_FN + 3
    End Sub

End Module
End Namespace
