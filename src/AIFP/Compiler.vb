Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Environment
Imports System.IO
Imports System.Text

Namespace AIFP
Module Compiler

#Region "Declarations"

    ' Binary file structure (in bytes)
    ' ============================================================================================================
    ' Description               Byte offset         value                                   type (length)
    ' ------------------------------------------------------------------------------------------------------------
    ' File Format               0                   01 00 56 9D 98 00 AA 62 67 FF FF FF FF FF 00 00   (16)
    ' Index Quantity            +168                04                                      int32   (4)
    ' Index Records             +172                4 records of 20 bytes each
    ' File Header END           +252
    '
    ' Index record structure
    ' ============================================================================================================
    ' Description                   Byte offset                                 type (length)
    ' ------------------------------------------------------------------------------------------------------------
    ' Quantity of items             +0                                          int32   (4)
    ' Record size                   +4                                          int32   (4)
    ' Unknown (always 1)            +8                                          int32   (4)
    ' Data ID                       +12                                         int32   (4)
    ' Offset of data in file        +16                                         int32   (4)
    ' END INDEX                     +20

    '----------------
    ' A i r p o r t s
    '----------------
    ' ============================================================================================================
    ' Description               Byte offset                                         type (length)
    ' ============================================================================================================
    ' ICAO Ident.               +0                                                  char[4] (4)
    ' Latitude                  +4                                                  int32   (4)
    ' Longitude                 +8                                                  int32   (4)
    ' Altitude                  +12                                                 int16   (2)
    ' =============================================================================================================
    '
    ' Latitude/Longitude scale factors
    ' ------------------------------------------------------------------------------------------------
    ' Decode Longitude:  value * KLON
    ' Decode Latitude:   value * KLAT
    '
    Const AP_ICAO As Integer = 0
    Const AP_LAT As Integer = 4
    Const AP_LON As Integer = 8
    Const AP_ELEV As Integer = 12
    Const AP_SIZE As Integer = 16
    Const KLAT As Double = 0.0000001570521485534928
    Const KLON As Double = 0.0000000014629180792671596
    Const DUMMY_AP_FILEITEM_ICAO As String = "*#@"

    Dim bAP() As Byte

    '-----------------
    ' A i r c r a f t
    '-----------------
    ' ============================================================================================================
    ' Description               Byte offset                                         type (length)
    ' ============================================================================================================
    ' Record Size               +0                                                  int16   (2)
    ' Ref Number                +4                                                  int32   (4)
    ' Cruise speed              +8                                                  int16   (2)
    ' Ac Title                  +10                                                 null terminated string
    ' ===========================================================================================================
    Const AC_RECSIZE As Integer = 0
    Const AC_REFNO As Integer = 4
    Const AC_CRUISE As Integer = 8
    Const AC_TITLE As Integer = 10
    Dim bAC() As Byte

    '-------------------------------------
    ' F l i g h t  P l a n   R e c o r d
    '-------------------------------------
    ' ============================================================================================================
    ' Description       Byte offset     type (length)       Additional notes
    ' ------------------------------------------------------------------------------------------------------------
    ' Record Size       +0              int32   (4)
    ' FP Ref No.        +4              int32   (4)
    ' AC Ref No.        +8              int32   (4)
    ' AC registration   +12             char[8] (8)
    ' Level             +20             int8    (1)
    ' Other flags       +21             int8    (1)         repeat index (bits 0-2), IFR (bit 4)
    ' LEGS START        +22
    ' ============================================================================================================
    Const FP_RECLEN As Integer = 0
    Const FP_FPREF As Integer = 4
    Const FP_ACREFNO As Integer = 8
    Const FP_ACREG As Integer = 12

    Const FP_LEVEL As Integer = 20
    Const FP_OTHERDATA As Integer = 21
    Const FP_LEGS_START As Integer = 22

    Dim bFP() As Byte

    '----------------
    ' L e g s
    '----------------
    ' ============================================================================================================
    ' Description               --- FS9 ---        --- FSX ---
    ' ============================================================================================================
    ' Departure Time            +0 (2 bytes)       +0 (4 bytes)
    ' Arrival Time              +2 (2 bytes)       +4 (4 bytes)
    ' Airport Destination       +4 (ICAO)          +8 (ICAO)
    ' Altitude & FN             +8 (3 bytes)       +12 (3 bytes)     altitude in the low 10 bits
    ' Flags                     +11 (1 byte)       +15 (1 byte)      use FN (bit 0), touch and go (bit 1)
    ' ============================================================================================================
    Const LEG_ALT_FN_DIV As Integer = 1024
    Const LEG_REPEAT_MASK As Integer = &H7
    Const LEG_IFR_VFR_MASK As Integer = &H10
    Const LEG_USEFN_MASK As Integer = &H1
    Const LEG_TNG_MASK As Integer = &H2
    Const Leg_USERETA_MASK As Integer = &H80

    Const LEG_SIZE As Integer = 12

    ' Leg Offsets which vary between FSX/others
    Dim nAITimeBytes As Integer
    Dim nLeg_DepTime As Integer
    Dim nLeg_ArrTime As Integer
    Dim nLeg_Dest As Integer
    Dim nLeg_Alt_FN As Integer
    Dim nLeg_Flags As Integer
    Dim nLeg_Size As Integer

    '---------------------------------
    ' Sector Crossing Table Entry
    '---------------------------------
    Const SC_FPREF As Integer = 0
    Const SC_ENTRY As Integer = 4
    Const SC_EXIT_FS9 As Integer = 6
    Const SC_EXIT_FSX As Integer = 8

    Const SC_RECLEN = 0
    Const SC_SREF = 4
    Const SC_SC_START = 8

    Const SC_SC_FPREF = 0
    Const SC_SC_ENTRY As UInt32 = 4
    Const SC_SC_EXIT As UInt32 = 6

    Const SC_SC_SIZE_FS9 = 8
    Const SC_SC_SIZE_FSX = 12

    Dim bSC() As Byte

    Public bFSX As Boolean
    Dim listSC As List(Of SC)

#End Region

    Private BGLHEADER_0 As Byte() = {&H1, &H0, &H56, &H9D, &H98, &H0, &HAA, &H62, &H67, &HFF, &HFF, &HFF, &HFF, &HFF, &H0, &H0}
    Private Const BGLHEADER_SIZE As Integer = 252
    Private Const BGLHEADER_INDEX_QTY As Integer = 168
    Private BGLHEADER_H2E As Byte = 168
    Private BGLHEADER_H76 As Byte() = {&H21, &H43, &H65, &H87}
    Private BGLHEADER_H94 As Byte = 202
    Dim bCompiledAIFP_Normal As Boolean = False

    Const INDEX_START As Integer = 172
    Const INDEX_RECSIZE As Integer = 20
    Const INDEX_QTY As Integer = 0

    Const DATA_QTY As Integer = 0
    Const DATA_RECSIZE As Integer = 4
    Const DATA_UNKNOWN As Integer = 8

    Const DATA_ID As Integer = 12
    Const DATA_ID_AP As Integer = 1
    Const DATA_ID_AC As Integer = 2
    Const DATA_ID_FP_FS9 As Integer = 3
    Const DATA_ID_SC_FS9 As Integer = 4
    Const DATA_ID_FP_FSX As Integer = 5
    Const DATA_ID_SC_FSX As Integer = 6

    Const DATA_OFFSET As Integer = 16

    Const ITEM_OFFSET As Integer = 4
    Const ITEM_INDEX_SIZE As Integer = 8

    Const NM_PER_RAD As Double = 3437.746770784939595941263947278
    Const BIT_24 As Integer = 2 ^ 24
    Const BIT_25 As Integer = 2 ^ 25

    '-------------------------------------
    ' D E C O M P I L E   T R A F F I C
    '-------------------------------------
    Dim bHeader(251) As Byte
    Dim nRepeat_M As Integer() = {60, 120, 240, 360, 480, 720, 1440, 10080} ' 10080 = 7 days * 1440
    ' used to force passed by value
    Private listAP_Compile As New List(Of APListItem)
    Dim nFPs As Integer

    Friend Function DecompileTrafficBGL(ByRef sTrafficPath As String, _
                                        ByRef listAP As List(Of APListItem), _
                                        ByRef listAC As List(Of ACListItem), _
                                        ByRef listFP As List(Of FPListItem)) As Boolean

        DecompileTrafficBGL = True
        Dim fsTraffic As FileStream = Nothing
        Dim bHeader(BGLHEADER_SIZE - 1) As Byte
        Dim data(1000) As Byte
        Dim ndxOffset As Integer
        Dim datOffset As Integer
        Dim datID As Integer
        Dim datLen As Integer
        Dim sError As String = ""
        Dim j As Integer
        Dim i As Integer

        bCompiledAIFP_Normal = False

        Try

            Dim fiTraffic As New FileInfo(sTrafficPath)
            fsTraffic = fiTraffic.OpenRead

            fsTraffic.Read(bHeader, 0, BGLHEADER_SIZE)

            If CheckTrafficFile(bHeader, False) Then

                ndxOffset = INDEX_START

                For j = 1 To 4

                    datOffset = BitConverter.ToUInt32(bHeader, ndxOffset + DATA_OFFSET)
                    datID = BitConverter.ToUInt32(bHeader, ndxOffset + DATA_ID)

                    ndxOffset += INDEX_RECSIZE

                    If j < 0 Then
                        datLen = BitConverter.ToUInt32(bHeader, ndxOffset + DATA_OFFSET) - datOffset
                    Else
                        datLen = fsTraffic.Length - datOffset
                    End If

                    If datLen > UBound(data) Then
                        ReDim data(datLen - 1)
                    End If
                    fsTraffic.Position = datOffset
                    fsTraffic.Read(data, 0, datLen)

                    Select Case datID

                        Case DATA_ID_AP
                            sError = DecompileAirports(data, datOffset, listAP)

                        Case DATA_ID_AC
                            sError = DecompileAircraft(data, datOffset, listAC)

                        Case DATA_ID_FP_FS9, DATA_ID_FP_FSX
                            bFSX = datID = DATA_ID_FP_FSX
                            sError = DecompileFlightPlans(data, datOffset, listFP)

                        Case DATA_ID_SC_FS9, DATA_ID_SC_FSX
                            ' ignore

                        Case Else
                            sError = "Unexpected data found in file"
                    End Select

                    If AIFP.bAbort Then
                        Exit For
                    End If

                    If sError <> "" Then
                        MsgBox(sError)
                        Exit For
                    End If

                Next

                DecompileTrafficBGL = (sError <> "")

                If bCompiledAIFP_Normal Then
                    ' correct the cruise speeds : the .bgl files hold half the cruise speeds
                    For i = 0 To listAC.Count - 1
                        listAC(i).Cruise = listAC(i).Cruise + listAC(i).Cruise
                    Next
                End If

            Else
                MsgBox("""" & sTrafficPath & """ is not a MSFS traffic file.")
            End If

        Catch ex As Exception
            MsgBox("Unable to decompile """ & sTrafficPath & """." & vbNewLine & ex.Message)
            DecompileTrafficBGL = True

        Finally
            If Not fsTraffic Is Nothing Then
                fsTraffic.Close()
                fsTraffic.Dispose()
            End If

        End Try

        DecompileTrafficBGL = Not (DecompileTrafficBGL Or AIFP.bAbort)

    End Function

    Private Function DecompileAirports(ByRef data() As Byte, ByVal iStart As Integer, ByRef listAP As List(Of APListItem)) As String

        Dim ap As APListItem
        Dim iDataStart, nData As Integer

        DecompileAirports = ""

        nData = BitConverter.ToUInt32(data, 4) - iStart - 1
        ProgressBar.NewProgressBar_2(nData \ 8, "Decompiling Airports", "Airports")

        For j As Integer = 0 To nData Step 8

            ProgressBar.IncProgressBar_2(1)
            If AIFP.bAbort Then Exit For

            ap = New APListItem

            ' get the Airport ICAO ID
            iDataStart = BitConverter.ToInt32(data, j + 4) - iStart
            GetStringFromBytes(ap.ICAO, data, iDataStart + AP_ICAO, 4)

            If Not ap.ICAO.Equals(DecompileAirports, StringComparison.InvariantCultureIgnoreCase) Then

                ' add position data for this airport to the list
                DecompileAirports = ap.ICAO

                ap.Latitude = BitConverter.ToInt32(data, iDataStart + AP_LAT) * KLAT
                ap.Longitude = BitConverter.ToInt32(data, iDataStart + AP_LON) * KLON
                ap.Elevation = BitConverter.ToInt16(data, iDataStart + AP_ELEV)
                ap.PositionKnown = True
                ap.Valid = True

                If ap.ICAO.Equals(DUMMY_AP_FILEITEM_ICAO, StringComparison.InvariantCultureIgnoreCase) AndAlso ap.Latitude = 0 AndAlso ap.Longitude = 0 AndAlso ap.Elevation = 0 Then
                    bCompiledAIFP_Normal = True
                Else
                    listAP.Add(ap)
                End If
            End If
        Next

        ProgressBar.CloseProgressBar_2()
        Return ""

    End Function

    Private Function DecompileAircraft(ByRef data() As Byte, ByVal iStart As Integer, ByRef listAC As List(Of ACListItem)) As String

        Dim ac As ACListItem
        Dim iDataStart, nData As Integer

        DecompileAircraft = ""

        nData = BitConverter.ToUInt32(data, 4) - iStart - 1
        ProgressBar.NewProgressBar_2(nData \ 8, "Decompiling Aircraft", "Aircraft")

        For j As Integer = 0 To nData Step 8

            ProgressBar.IncProgressBar_2(1)
            If AIFP.bAbort Then Exit For

            ac = New ACListItem

            iDataStart = BitConverter.ToInt32(data, j + 4) - iStart
            ac.RefNo = BitConverter.ToInt16(data, iDataStart + AC_REFNO) + 1 'RefNo start at 0
            ac.Cruise = BitConverter.ToUInt16(data, iDataStart + AC_CRUISE)
            GetStringFromBytes(ac.Title, data, iDataStart + AC_TITLE, -1)
            ac.Valid = True

            If ac.RefNo = 0 AndAlso ac.Cruise = 0 AndAlso ac.Title = "" Then
                bCompiledAIFP_Normal = True
            Else
                listAC.Add(ac)
            End If
        Next

        ProgressBar.CloseProgressBar_2()
        Return ""

    End Function

    Private Function DecompileFlightPlans(ByRef data() As Byte, ByVal iStart As Integer, ByRef listFP As List(Of FPListItem)) As String

        Dim byOvw As Byte       ' flags byte of the flight plan or leg
        Dim fp As FPListItem
        Dim i, iDataStart As Integer
        Dim iLeg, iLegEnd, n, nData As Integer

        Dim leg As FPListItem.Leg
        Dim uyhword As UInt32

        SetLegOffsets()

        DecompileFlightPlans = ""

        nData = BitConverter.ToUInt32(data, 4) - iStart - 1
        ProgressBar.NewProgressBar_2(nData \ 8, "Decompiling Flight Plans", "Flight Plans")

        For i = 0 To nData Step 8

            ProgressBar.IncProgressBar_2(1)
            If AIFP.bAbort Then Exit For

            fp = New FPListItem

            iDataStart = BitConverter.ToInt32(data, i + 4) - iStart

            ' set data for this FP
            fp.ACRefNo = BitConverter.ToUInt16(data, iDataStart + FP_ACREFNO) + 1
            GetStringFromBytes(fp.ACReg, data, iDataStart + FP_ACREG, -1)
            fp.Level = data(iDataStart + FP_LEVEL)
            byOvw = data(iDataStart + FP_OTHERDATA)
            n = byOvw And 7
            fp.Repeat = nRepeat_M(n)
            If (byOvw And 16) > 0 Then
                fp.IFR = 1
            Else
                fp.IFR = 0
            End If

            ' decode the legs of this flight plan
            iLeg = iDataStart + FP_LEGS_START
            iLegEnd = iDataStart + BitConverter.ToInt32(data, iDataStart + FP_RECLEN) - 1

            While iLeg < iLegEnd

                leg = New FPListItem.Leg
                With leg

                    byOvw = data(iLeg + nLeg_Flags)
                    If (byOvw And LEG_USEFN_MASK) > 0 Then
                        .UseFN = 1
                    Else
                        .UseFN = 0
                    End If
                    .TNG = (byOvw And LEG_TNG_MASK) > 0

                    GetStringFromBytes(.Dest_ICAO, data, iLeg + nLeg_Dest, 4)

                    uyhword = data(iLeg + nLeg_Alt_FN + 2)
                    uyhword <<= 16
                    uyhword += BitConverter.ToUInt16(data, iLeg + nLeg_Alt_FN)
                    .Alt = uyhword Mod LEG_ALT_FN_DIV
                    .FN = uyhword \ LEG_ALT_FN_DIV

                    If bFSX Then
                        .DepTime = DecodeAITime(BitConverter.ToUInt32(data, iLeg + nLeg_DepTime))
                        .ArrTime = DecodeAITime(BitConverter.ToUInt32(data, iLeg + nLeg_ArrTime))
                    Else
                        .DepTime = DecodeAITime(BitConverter.ToUInt16(data, iLeg + nLeg_DepTime))
                        .ArrTime = DecodeAITime(BitConverter.ToUInt16(data, iLeg + nLeg_ArrTime))
                    End If
                    .Duration = .ArrTime - .DepTime
                    If .Duration < 0 Then .Duration += fp.Repeat

                    fp.Legs.Add(leg)
                    iLeg += nLeg_Size

                End With
            End While

            ' add this flight plan to the collection
            fp.Valid = True
            listFP.Add(fp)
        Next

        ProgressBar.CloseProgressBar_2()
        Return ""

    End Function

#Region "Compile Traffic BGL"
    Public Function CompileTrafficFile(ByRef sTrafficPath As String, _
                                       ByRef listFP As List(Of FPListItem), _
                                       ByRef listAP As List(Of APListItem), _
                                       ByRef listAC As List(Of ACListItem), _
                                       ByVal bFSX_Flag As Boolean) As Boolean

        Dim fsTraffic As FileStream = Nothing
        Dim i As Integer
        Dim iJ As Integer
        Dim nSC_DataType As Integer
        Dim nSC_FSType As Integer
        Dim nSize_AP As Integer
        Dim nSize_AC As Integer
        Dim nSize_FP As Integer
        Dim nSize_SC As Integer
        Dim nOffset_Data As Integer
        Dim nOffset_Index As Integer

        CompileTrafficFile = False
        bFSX = bFSX_Flag

        Try

            ' copy the standard BGL header [0-15] (and zero [16-167])
            CopyBytes(BGLHEADER_0, bHeader, 0, 16)
            For iJ = 16 To 167
                bHeader(iJ) = 0
            Next

            ' fixed header values
            bHeader(46) = BGLHEADER_H2E
            CopyBytes(BGLHEADER_H76, bHeader, 118, 4)
            bHeader(148) = BGLHEADER_H94

            ' The standard BGL file has FOUR entries in it's index
            ' (Airport, Aircraft, FlightPlans, Sectors).
            CopyBytes(BitConverter.GetBytes(CInt(4)), bHeader, BGLHEADER_INDEX_QTY, 4)

            ' The first index entry follows the index quantity
            nOffset_Index = INDEX_START

            ' The first data block follows the header
            nOffset_Data = BGLHEADER_SIZE

            ' Make a copy of all the airports to compile, because we will modify the list and we don't
            ' want changes getting back to the caller as the list is passed by reference.
            listAP_Compile.Clear()
            For i = 0 To listAP.Count - 1
                listAP_Compile.Add(listAP(i))
            Next

            ' Compile all Airport data (a dummy airport marks the file as compiled by this program)
            nSize_AP = CompileAirports(listAP_Compile, nOffset_Data)
            If nSize_AP = 0 OrElse AIFP.bAbort Then Return False
            MakeIndexRecord(DATA_ID_AP, AP_SIZE, listAP_Compile.Count, nOffset_Index, nOffset_Data)
            nOffset_Index += INDEX_RECSIZE
            nOffset_Data += nSize_AP

            ' Compile AIRCRAFT
            nSize_AC = CompileAircraft(listAC, nOffset_Data)
            If nSize_AC = 0 OrElse AIFP.bAbort Then Return False
            MakeIndexRecord(DATA_ID_AC, 0, listAC.Count, nOffset_Index, nOffset_Data)
            nOffset_Index += INDEX_RECSIZE
            nOffset_Data += nSize_AC

            ' Compile FLIGHT PLANS (and get number of flight plans to use in the SC table)
            nSize_FP = CompileFlightPlans(listFP, nOffset_Data)
            If nSize_FP = 0 Then Return False

            ' Make a record for the FLIGHT PLANS INDEX
            If bFSX Then
                nSC_DataType = DATA_ID_FP_FSX
                nSC_FSType = DATA_ID_SC_FSX
            Else
                nSC_DataType = DATA_ID_FP_FS9
                nSC_FSType = DATA_ID_SC_FS9
            End If
            MakeIndexRecord(nSC_DataType, 0, nFPs, nOffset_Index, nOffset_Data)
            nOffset_Index += INDEX_RECSIZE
            nOffset_Data += nSize_FP

            ' Build the SECTOR TABLE
            Call CompileSectorTables(listFP, listAP_Compile, listAC, nOffset_Data)

            If listSC.Count = 0 OrElse AIFP.bAbort Then Return False

            ' Make a record for the SECTOR TABLE INDEX
            MakeIndexRecord(nSC_FSType, 0, listSC.Count, nOffset_Index, nOffset_Data)

            ' Make the SECTOR TABLE, which follows the flight plans at nOffset_Data, before the
            ' file is recreated, so an abort leaves the old traffic file as it was
            nSize_SC = MakeSectorCrossingTable(listFP, nOffset_Data)
            If AIFP.bAbort Then Return False

            If BackupFile(sTrafficPath) Then

                Dim fiTraffic As New FileInfo(sTrafficPath)

                ' write the file header and the airport, aircraft and flight plan tables
                fsTraffic = fiTraffic.Create
                fsTraffic.Write(bHeader, 0, BGLHEADER_SIZE)
                fsTraffic.Write(bAP, 0, nSize_AP)
                fsTraffic.Write(bAC, 0, nSize_AC)
                fsTraffic.Write(bFP, 0, nSize_FP)
                ReDim bAP(0), bAC(0), bFP(0)

                ' write the SECTOR TABLE to traffic file
                fsTraffic.Write(bSC, 0, nSize_SC)

            Else
                CompileTrafficFile = True
            End If

        Catch ex As Exception
            MsgBox("Unable to save traffic file  """ & sTrafficPath & """." & vbNewLine & ex.Message)
            CompileTrafficFile = True

        Finally
            If Not fsTraffic Is Nothing Then
                fsTraffic.Close()
                fsTraffic.Dispose()
            End If

        End Try

        CompileTrafficFile = Not (CompileTrafficFile Or AIFP.bAbort)

    End Function

    Private Function CompileAirports(ByRef listAP As List(Of APListItem), ByVal nOffset As Integer) As Integer

        Dim ap As APListItem
        Dim a_iPos As Integer
        Dim i As Integer
        Dim iAP As Integer
        Dim j As Integer
        Dim nAP As Integer

        If Not AIFP.bCompileRaw Then
            ' Add an 'invisible' airport for info. purposes
            ap = New APListItem With {.ICAO = DUMMY_AP_FILEITEM_ICAO}
            listAP.Insert(0, ap)
        End If

        nAP = listAP.Count
        ProgressBar.NewProgressBar_2(nAP, "Compiling Airports", "Airports")

        listAP.Sort(New Compare_ICAO_Reverse)

        ReDim bAP(24 * nAP)

        iAP = 0             ' pointer to location in AP table to write the index and offset
        j = nAP * 8         ' pointer to location in AP table to write the data for the airport

        For i = 0 To nAP - 1

            ProgressBar.IncProgressBar_2(1)
            If AIFP.bAbort Then Exit For

            ap = listAP(i)

            ' WRITE THE FOLLOWING :
            ' Index: ICAO [+0], offset of the airport data [+4]
            ' Data:  ICAO [+0], Latitude [+4], Longitude [+8], Elevation [+12]

            'Write AIRPORT INDEX
            CopyBytes(GetBytesFromString(ap.ICAO.ToUpper), bAP, iAP, 4)
            CopyBytes(BitConverter.GetBytes(nOffset + j), bAP, iAP + 4, 4)

            'Write Airport DATA: ICAO, Lat, Long, Elevation
            For a_iPos = 0 To 3
                bAP(j + AP_ICAO + a_iPos) = bAP(iAP + a_iPos)
            Next

            CopyBytes(BitConverter.GetBytes(CLng(ap.Latitude / KLAT)), bAP, j + AP_LAT, 4)
            CopyBytes(BitConverter.GetBytes(CLng(ap.Longitude / KLON)), bAP, j + AP_LON, 4)
            CopyBytes(BitConverter.GetBytes(CInt(ap.Elevation)), bAP, j + AP_ELEV, 2)

            j += AP_SIZE
            iAP += 8

        Next

        ProgressBar.CloseProgressBar_2()
        Return j

    End Function

    Private Function CompileAircraft(ByRef listAC As List(Of ACListItem), ByVal nOffset As Integer) As Integer

        Dim ac As ACListItem
        Dim nAC As Integer
        Dim iAC As Integer
        Dim j As Integer
        Dim n As Integer
        Dim nID As Integer
        Dim nHasAC As Integer
        Dim nSize As Integer
        Dim nTL As Integer

        nAC = listAC.Count
        ProgressBar.NewProgressBar_2(nAC, "Compiling Aircraft", "Aircraft")

        ' get the length required for the titles by adding the length of all titles
        nTL = 0
        For j = 0 To nAC - 1
            nTL += listAC(j).Title.Length
        Next

        ' Size = 8 (index) + 10 (record header) + title length + 1 (terminator) for each aircraft
        ReDim bAC(19 * nAC + nTL)

        iAC = 0         ' pointer to location in AC table at which to write the index and offset
        n = nAC * 8     ' pointer to location in AC table to write the data for the aircraft

        For j = 0 To nAC - 1

            ProgressBar.IncProgressBar_2(1)
            If AIFP.bAbort Then Exit For

            ac = listAC(j)

            ' WRITE THE FOLLOWING :
            ' Index: REF NO [+0], offset of the aircraft data [+4]
            ' Data:  record size [+0], REF NO [+4], cruise speed [+8], title + 0x00 terminator [+10]

            nID = ac.RefNo - 1

            'Write AIRCRAFT INDEX
            CopyBytes(BitConverter.GetBytes(nID), bAC, iAC, 4)
            CopyBytes(BitConverter.GetBytes(nOffset + n), bAC, iAC + 4, 4)

            ' LENGTH OF TITLE + NULL
            nSize = ac.Title.Length + 1
            CopyBytes(BitConverter.GetBytes(nID), bAC, n + 4, 4)

            ' cruise speed
            nHasAC = ac.Cruise
            If Not AIFP.bCompileRaw Then nHasAC \= 2
            CopyBytes(BitConverter.GetBytes(nHasAC), bAC, n + 8, 4)

            ' Aircraft TITLE
            CopyBytes(GetBytesFromString(ac.Title & vbNullChar), bAC, n + AC_TITLE, nSize)
            nSize += AC_TITLE

            CopyBytes(BitConverter.GetBytes(nSize), bAC, n + AC_RECSIZE, 2)

            ' update pointers
            n += nSize
            iAC += 8

        Next

        ProgressBar.CloseProgressBar_2()

        Return n

    End Function

    Private Function CompileFlightPlans(ByRef listFP As List(Of FPListItem), ByVal nOffset As Integer) As Integer

        Dim fp As FPListItem
        Dim leg As FPListItem.Leg

        Dim iFlightPlan As Integer
        Dim iLeg As Integer
        Dim j As Integer
        Dim nLegs As Integer
        Dim nRepeat As Integer
        Dim newfpref As Integer
        Dim nPlanFPrefs As Integer

        ProgressBar.NewProgressBar_2(listFP.Count, "Compiling Flight Plans", "Flight Plans")
        nFPs = 0
        nLegs = 0

        ' Get the number of defined flight plans and their legs.
        For iFlightPlan = 0 To listFP.Count - 1
            If listFP(iFlightPlan).ACRefNo >= 0 Then
                nFPs += 1
                nLegs += listFP(iFlightPlan).Legs.Count
            End If
        Next

        SetLegOffsets()

        ' Each flight plan takes an 8 byte index entry, a 22 byte record header and its legs
        ReDim bFP(30 * nFPs + nLegs * nLeg_Size)

        j = 0                   ' pointer to the index entry of the flight plan
        nPlanFPrefs = nFPs * 8  ' pointer to the data of the flight plan
        newfpref = 0 - nFPs - 1

        For iFlightPlan = 0 To listFP.Count - 1

            ProgressBar.IncProgressBar_2(1)
            If AIFP.bAbort Then Exit For

            fp = listFP(iFlightPlan)
            If fp.ACRefNo < 0 Then Continue For

            ' Write the index entry: FP ref [+0], offset of the FP data [+4]
            CopyBytes(BitConverter.GetBytes(newfpref), bFP, j, 4)
            CopyBytes(BitConverter.GetBytes(nOffset + nPlanFPrefs), bFP, j + 4, 4)

            ' get the repeat index of this flight plan
            For nRepeat = 0 To UBound(nRepeat_M)
                If fp.Repeat = nRepeat_M(nRepeat) Then Exit For
            Next

            ' record length, FP ref, aircraft ref, registration, level and flags
            CopyBytes(BitConverter.GetBytes(FP_LEGS_START + fp.Legs.Count * nLeg_Size), bFP, nPlanFPrefs + FP_RECLEN, 4)
            CopyBytes(BitConverter.GetBytes(newfpref), bFP, nPlanFPrefs + FP_FPREF, 4)
            CopyBytes(BitConverter.GetBytes(fp.ACRefNo - 1), bFP, nPlanFPrefs + FP_ACREFNO, 4)
            CopyBytes(GetBytesFromString(fp.ACReg & vbNullChar), bFP, nPlanFPrefs + FP_ACREG, 8)
            bFP(nPlanFPrefs + FP_LEVEL) = CByte(fp.Level)
            bFP(nPlanFPrefs + FP_OTHERDATA) = CByte(((fp.IFR And 1) << 4) + nRepeat)

            nPlanFPrefs += FP_LEGS_START
            nLegs = fp.Legs.Count

            ' write the legs
            For iLeg = 0 To nLegs - 1

                leg = fp.Legs(iLeg)
                With leg

                    CopyBytes(BitConverter.GetBytes(EncodeAITime(.DepTime, nRepeat, fp.Repeat)), bFP, nPlanFPrefs + nLeg_DepTime, nAITimeBytes)
                    CopyBytes(BitConverter.GetBytes(EncodeAITime(.DepTime + .Duration, nRepeat, fp.Repeat)), bFP, nPlanFPrefs + nLeg_ArrTime, nAITimeBytes)
                    CopyBytes(GetBytesFromString(.Dest_ICAO), bFP, nPlanFPrefs + nLeg_Dest, 4)
                    CopyBytes(BitConverter.GetBytes((.FN << 10) + (.Alt And 1023)), bFP, nPlanFPrefs + nLeg_Alt_FN, 3)
                    bFP(nPlanFPrefs + nLeg_Flags) = CByte((.UseFN And 1) + (CByte(.TNG) And 2))

                    nPlanFPrefs = nPlanFPrefs + nLeg_Size

                End With

            Next

            newfpref += 1
            j += 8

        Next

        ProgressBar.CloseProgressBar_2()

        CompileFlightPlans = nPlanFPrefs

    End Function

    Private Function CompileSectorTables(ByRef listFP As List(Of FPListItem), _
                                                ByRef listAP As List(Of APListItem), _
                                                ByRef listAC As List(Of ACListItem), _
                                                ByVal nOffset As Integer) As Boolean

        Dim fp As FPListItem
        Dim leg As FPListItem.Leg

        ProgressBar.NewProgressBar_2(listFP.Count, "Compiling Sector Table", "Sector Table")
        '
        ' Sector Crossing Table
        ' ---------------------
        ' For each sector crossed by a flight plan a crossing is saved holding the
        ' flight plan reference and the AI times of entering and leaving the sector.
        ' The route of each leg is followed along the great circle from the departure
        ' to the destination airport to find the points where it crosses sector boundaries.
        '

        Dim bMakeSC As Boolean
        Dim bOutsideSC As Boolean
        Dim bReset As Boolean

        Dim d_hdgLeg As Double
        Dim d_hDistance As Double
        Dim d_Speed As Double

        Dim d_tmpDistance As Double
        Dim d_tmpLat As Double
        Dim d_tmpLon As Double

        Dim d_loDistance As Double
        Dim d_pDistance As Double
        Dim d_midDistance As Double

        Dim d_LegLat As Double
        Dim d_LegLon As Double

        Dim u_SCOld As UInteger
        Dim u_LastSector As UInteger
        Dim u_PrevTimeExit As UInteger

        Dim i As Integer
        Dim iDuration As Integer
        Dim iLeg As Integer

        Dim nAC As Integer
        Dim nCR As Integer
        Dim nOrigFPRef As Integer
        Dim nRepeat As Integer

        Dim u_Sec As UInteger
        Dim u_SecMid As UInteger

        Dim u_Sect As UInteger
        Dim u_SectNew As UInteger

        Dim u_Start As UInteger
        Dim u_TimeEntry As UInteger

        ' Sort the list of AIRPORTS for the position lookups
        listAP.Sort(New Compare_ICAO)

        ' initialise a list which will hold all the sectors which our flight plans cross.
        ' This list will store for each sector, each flight plan that crosses that sector
        ' as well as the entry and exit times for the sector.
        listSC = New List(Of SC)

        nOrigFPRef = 0 - nFPs - 1

        ' go thru the flight plans and build the sector list for these flight plans.
        For Each fp In listFP

            If fp.ACRefNo < 0 Then Continue For

            ProgressBar.IncProgressBar_2(1)
            If AIFP.bAbort Then Exit For

            nAC = fp.ACRefNo

            ' Find the cruise speed of the Ac used for this FP
            fp.Cruise = 2
            For i = 0 To listAC.Count - 1
                If nAC = listAC(i).RefNo Then
                    fp.Cruise = listAC(i).Cruise / NM_PER_RAD / 60
                    Exit For
                End If
            Next

            ' Get the type of REPEATS used
            For nRepeat = 0 To UBound(nRepeat_M)
                If fp.Repeat = nRepeat_M(nRepeat) Then Exit For
            Next

            nCR = fp.Legs.Count

            ' The first leg starts at the destination of the last leg.
            Call GetAirportPosition(fp.Legs.Item(nCR - 1).Dest_ICAO, listAP, d_LegLat, d_LegLon)

            u_LastSector = SectorFromPosition(d_LegLat, d_LegLon)
            u_SCOld = u_LastSector

            bOutsideSC = False
            bMakeSC = False
            bReset = True

            ' FIND THE ROUTE and map each sector boundary crossing.
            For iLeg = 0 To nCR - 1

                leg = fp.Legs.Item(iLeg)

                ' get the position of the destination airport
                Call GetAirportPosition(leg.Dest_ICAO, listAP, d_tmpLat, d_tmpLon)

                ' get destination sector
                u_Sect = SectorFromPosition(d_tmpLat, d_tmpLon)

                If u_Sect = u_LastSector Then

                    ' Flight path remains in same sector for this leg.
                    Call SaveSectorCrossing(u_LastSector, nOrigFPRef, 0, 0)

                    If (iLeg = 0) Then bReset = False
                    bOutsideSC = True

                Else

                    ' get distance and heading of this leg
                    Call GreatCircle(d_LegLat, d_LegLon, d_tmpLat, d_tmpLon, d_hDistance, d_hdgLeg, True)

                    ' If checks fail we skip the rest of this flight plan.
                    If (d_hDistance = 0) Then Exit For

                    ' get the speed for this leg
                    iDuration = leg.Duration - 15 - 15
                    If leg.TNG Or iDuration <= 0 Then
                        d_Speed = fp.Cruise
                    Else
                        d_Speed = d_hDistance / iDuration
                    End If

                    d_tmpDistance = 0
                    u_SectNew = u_LastSector

                    ' loop through sectors until we reach the final sector on the route
                    While u_SectNew <> u_Sect

                        d_loDistance = d_tmpDistance
                        d_pDistance = d_loDistance + 0.029088820866572156    ' 100 nm in radians

                        If d_pDistance > d_hDistance Then d_pDistance = d_hDistance

                        ' get the sector at the end of this portion of the route
                        u_Sec = SectorFromDistAndHeading(d_LegLat, d_LegLon, d_pDistance, d_hdgLeg)
                        If u_Sec = u_SectNew Then Exit While

                        ' narrow down the position of the boundary to 0.1 nm
                        While d_loDistance < d_pDistance - 0.000029088820866572157

                            d_midDistance = (d_loDistance + d_pDistance) / 2

                            u_SecMid = SectorFromDistAndHeading(d_LegLat, d_LegLon, d_midDistance, d_hdgLeg)

                            If u_SecMid = u_SectNew Then
                                d_loDistance = d_midDistance
                            Else
                                d_pDistance = d_midDistance
                                u_Sec = u_SecMid
                            End If
                        End While

                        u_SectNew = u_Sec
                        d_tmpDistance = d_pDistance

                        ' time of crossing the boundary
                        u_PrevTimeExit = EncodeAITime(leg.DepTime + 15 + CInt(d_tmpDistance / d_Speed), nRepeat, fp.Repeat)

                        ' The first crossing of the flight plan is kept as the exit time of the
                        ' last sector, which is saved once all legs have been processed.
                        If bReset Then
                            u_TimeEntry = u_PrevTimeExit
                            bMakeSC = True
                            bReset = False
                        ElseIf Not bOutsideSC Then
                            Call SaveSectorCrossing(u_SCOld, nOrigFPRef, u_Start, u_PrevTimeExit)
                        End If

                        bOutsideSC = False
                        u_Start = u_PrevTimeExit

                        ' set the current sector as the previous sector
                        u_SCOld = u_SectNew

                    End While

                End If

                ' set current sector
                u_LastSector = u_Sect
                '
                d_LegLat = d_tmpLat
                d_LegLon = d_tmpLon

            Next

            ' save the crossing of the last sector
            If bMakeSC And Not bOutsideSC Then Call SaveSectorCrossing(u_LastSector, nOrigFPRef, u_Start, u_TimeEntry)

            nOrigFPRef += 1

        Next

        ProgressBar.CloseProgressBar_2()

        Return True

    End Function

    Private Function MakeSectorCrossingTable(ByRef listFP As List(Of FPListItem), ByVal nOffset As Long) As Integer

        Dim cr As SC.Crossing
        Dim i As Integer
        Dim iCR As Integer
        Dim iOffsetIndex As Integer
        Dim iOffsetSC As Integer

        Dim nBytes As Integer
        Dim nCR As Integer
        Dim n_CR As Integer
        Dim nSC As Integer
        Dim nSize As Integer

        ProgressBar.NewProgressBar_2(listSC.Count, "Building Sector Crossing Table", "Sector Crossings")

        ' -------------------------------------------------------------------------------------------------
        ' Index: 8 bytes per sector
        ' 1 - 4         Sector no
        ' 5 - 8         Offset of the crossings of the sector
        ' Data per sector: record size (int32), sector no (int32), crossings
        ' -------------------------------------------------------------------------------------------------

        ' n_CR is the total number of crossings
        n_CR = 0
        For nSC = 0 To listSC.Count - 1
            n_CR += listSC(nSC).Crossings.Count
        Next

        iOffsetIndex = 0                                ' Pointer to the Sector Number.
        iOffsetSC = listSC.Count * 8                    ' START OF THE SC DATA
        If bFSX Then
            nBytes = 12
        Else
            nBytes = 8
        End If

        nSize = iOffsetSC + ((8 + nBytes) * n_CR)

        ReDim bSC(nSize)

        For nSC = 0 To listSC.Count - 1

            ProgressBar.IncProgressBar_2(1)
            If AIFP.bAbort Then Return 0

            listSC(nSC).Crossings.Sort(New Compare_Entry)

            ' Remove duplicate FPRefs among the crossings without entry time.
            i = 1
            While i < listSC(nSC).Crossings.Count

                If listSC(nSC).Crossings(i).Time_Entry <> 0 Then Exit While
                If listSC(nSC).Crossings(i).FPRef = listSC(nSC).Crossings(i - 1).FPRef Then
                    listSC(nSC).Crossings.RemoveAt(i)
                    n_CR -= 1
                Else
                    i += 1
                End If
            End While

            nCR = listSC(nSC).Crossings.Count

            CopyBytes(BitConverter.GetBytes(listSC(nSC).Sector), bSC, iOffsetIndex, 4)
            CopyBytes(BitConverter.GetBytes(CInt(nOffset) + iOffsetSC), bSC, iOffsetIndex + 4, 4)

            iOffsetIndex += 8

            ' size of the record in bytes and the sector number
            CopyBytes(BitConverter.GetBytes(nCR * nBytes + 8), bSC, iOffsetSC, 4)
            CopyBytes(BitConverter.GetBytes(listSC(nSC).Sector), bSC, iOffsetSC + 4, 4)
            iOffsetSC += 8

            If bFSX Then

                'Crossing Structure for FSX : struct { uint32 FPRef; uint32 Entry; uint32 Exit;}
                For iCR = 0 To nCR - 1
                    cr = listSC(nSC).Crossings(iCR)
                    CopyBytes(BitConverter.GetBytes(cr.FPRef), bSC, iOffsetSC, 4)
                    CopyBytes(BitConverter.GetBytes(cr.Time_Entry), bSC, iOffsetSC + 4, 4)
                    CopyBytes(BitConverter.GetBytes(cr.Time_Exit), bSC, iOffsetSC + 8, 4)
                    iOffsetSC += nBytes
                Next

            Else

                'Crossing Structure for FS9 : struct { uint32 FPRef; uint16 Entry; uint16 Exit;}
                For iCR = 0 To nCR - 1
                    cr = listSC(nSC).Crossings(iCR)
                    CopyBytes(BitConverter.GetBytes(cr.FPRef), bSC, iOffsetSC, 4)
                    CopyBytes(BitConverter.GetBytes(CUShort(cr.Time_Entry)), bSC, iOffsetSC + 4, 2)
                    CopyBytes(BitConverter.GetBytes(CUShort(cr.Time_Exit)), bSC, iOffsetSC + 6, 2)
                    iOffsetSC += nBytes
                Next

            End If

        Next

        ProgressBar.CloseProgressBar_2()

        Return iOffsetSC

    End Function

#End Region

    Friend Function FindACInTrafficFile(ByRef sTrafficPath As String, ByRef sTitle As String) As Boolean

        '-----------------------------------------------------------------------------------------------------
        ' PURPOSE: Find this Aircraft title in the traffic file's Aircraft Table
        '-----------------------------------------------------------------------------------------------------

        Dim bHeader(BGLHEADER_SIZE - 1) As Byte
        Dim data(1000) As Byte
        Dim sACTitle As String = ""     ' title of the aircraft in the table

        Dim nACTable As Integer         ' pointer into the index / aircraft table
        Dim nCurrent As Integer         ' pointer to the data of the aircraft
        Dim nLength As Integer

        Dim iOffset As Integer          ' position of the aircraft table in the file
        Dim i As Integer

        Dim fs As FileStream = Nothing

        nACTable = INDEX_START

        Try

            Dim fi As New FileInfo(sTrafficPath)
            fs = fi.OpenRead

            fs.Read(bHeader, 0, BGLHEADER_SIZE)

            ' the aircraft table is the second index record
            nACTable = 192

            ' Get the Aircraft table offset in the file
            iOffset = BitConverter.ToUInt32(bHeader, nACTable + DATA_OFFSET)

            ' The next record is the flight plan table
            nACTable += INDEX_RECSIZE

            ' the length of the aircraft table is the difference to the offset of the next table
            i = BitConverter.ToUInt32(bHeader, nACTable + DATA_OFFSET) - iOffset
            If i > fs.Length - iOffset Then i = CInt(fs.Length - iOffset)
            If i > UBound(data) Then
                ReDim data(i - 1)
            End If
            fs.Position = iOffset
            fs.Read(data, 0, i)

            ' get the end of the index of the AC table
            nLength = BitConverter.ToUInt32(data, 4) - iOffset - 1

            For nACTable = 0 To nLength Step 8

                nCurrent = BitConverter.ToInt32(data, nACTable + 4) - iOffset
                GetStringFromBytes(sACTitle, data, nCurrent + AC_TITLE, -1)

                If sTitle.Equals(sACTitle, StringComparison.InvariantCultureIgnoreCase) Then
                    Return True
                End If
            Next

        Catch ex As Exception
            MsgBox("Unable to open file """ & sTrafficPath & """." & vbNewLine & ex.Message)

        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs.Dispose()
            End If

        End Try

        Return False

    End Function

    Private Function CheckTrafficFile(ByRef header() As Byte, ByVal bFS9Only As Boolean) As Boolean

        Dim i As Integer

        For i = 0 To UBound(BGLHEADER_0)
            If header(i) <> BGLHEADER_0(i) Then Exit For
        Next

        If i <= UBound(BGLHEADER_0) Then Return False

        ' the data IDs of the first three index records must be airports (1), aircraft (2)
        ' and flight plans (3 = FS9, 5 = FSX)
        If header(184) <> 1 OrElse header(204) <> 2 OrElse (Not header(224) = 3 AndAlso (bFS9Only OrElse header(224) <> 5)) Then Return False

        Return True

    End Function

    Public Function IsTrafficFile(ByVal sPath As String, ByVal bFS9Only As Boolean) As Integer

        Dim fiTraffic As FileInfo
        Dim fsType As FileStream
        Dim header(BGLHEADER_SIZE) As Byte

        Try

            fiTraffic = New FileInfo(sPath)
            fsType = fiTraffic.OpenRead
            fsType.Read(header, 0, 225)
            fsType.Close()
            fsType.Dispose()

            If CheckTrafficFile(header, bFS9Only) Then
                Return 1
            End If

            Return 0

        Catch ex As Exception
            Return -1
        End Try

    End Function

    Private Sub CopyBytes(ByVal bSource() As Byte, ByRef bDest() As Byte, ByVal nOffset As Integer, ByVal nBytes As Integer)

        Dim i As Integer
        Dim nEnd As Integer

        nEnd = UBound(bSource)
        If nBytes < nEnd Then nEnd = nBytes - 1

        For i = 0 To nEnd
            bDest(nOffset + i) = bSource(i)
        Next

        For i = i To nEnd
            bDest(nOffset + i) = 0
        Next

    End Sub

    Private Function GetBytesFromString(ByRef sString As String) As Byte()

        Dim uTextEncoding As New ASCIIEncoding

        Return uTextEncoding.GetBytes(sString)

    End Function
    Private Sub GetStringFromBytes(ByRef sString As String, ByRef aByte() As Byte, ByVal iChr As Integer, ByVal nChr As Integer)

        sString = ""

        While aByte(iChr) <> 0

            sString &= Chr(aByte(iChr))

            nChr += -1

            If nChr = 0 Then Exit Sub

            iChr += 1

        End While

    End Sub

    Private Function EncodeAITime(ByVal nTime As Integer, ByVal iRepeat As Integer, ByVal nRepeat As Integer) As UInt32

        ' Repeat index:
        ' --------------------------------------------------------
        ' 0 = hour (0- 59)
        ' 1 = 2 x hour (0-119)
        ' 2 = 4 x hour (0-239)
        ' 3 = 6 x hour (0-359)
        ' 4 = 8 x hour (0-479)
        ' 5 = 12 x hour (0-719)
        ' 6 = 24 x hour (0-1439)
        ' 7 = week (0-10079)
        '
        ' FSX:  repeat index in bits 24+, time as a fraction of the repeat period in 24 bits
        ' FS9:  repeat index in bits 13+, time as a fraction of the repeat period in 13 bits

        If bFSX Then
            ' weekly times are shifted by one day
            If iRepeat = 7 Then
                nTime -= AIFP.MINS_DAY
                If nTime < 0 Then nTime += AIFP.WEEK_IN_MINUTES
            End If

            Return CUInt((iRepeat << 24) + (CUInt(nTime / nRepeat * BIT_24) And (BIT_24 - 1)))

        End If

        ' FS9
        Dim idx As Integer
        Dim nEncodeNOffset As Integer
        Dim nDecodeAITime As Integer

        ' find the first encoded value which decodes to at least the given time
        idx = nTime
        Do
            nEncodeNOffset = (idx * 8192) \ nRepeat                        ' encode
            nDecodeAITime = (nEncodeNOffset * nRepeat) \ 8192              ' decode (should produce nTime)
            If nDecodeAITime >= nTime Then Exit Do

            idx += 1

        Loop

        Return CUInt((iRepeat << 13) + (nEncodeNOffset And 8191))

    End Function

    Private Function DecodeAITime(ByVal time As UInt32) As Integer

        Dim iRepeat As Integer

        If bFSX Then
            ' get the repeat index from the top 8 bits
            iRepeat = CInt(time >> 24)

            ' get the remaining 24 bits as a fraction of the whole repeat value
            DecodeAITime = CInt((time And (BIT_24 - 1)) / BIT_24 * nRepeat_M(iRepeat))

            If iRepeat = 7 Then
                DecodeAITime += AIFP.MINS_DAY
                If DecodeAITime >= AIFP.WEEK_IN_MINUTES Then DecodeAITime -= AIFP.WEEK_IN_MINUTES
            End If

            Return DecodeAITime

        End If

        ' FS9
        iRepeat = CInt(time >> 13)
        Return CInt((time And 8191) * nRepeat_M(iRepeat) \ 8192)

    End Function

    Private Sub MakeIndexRecord(ByVal nID As Integer, _
                                ByVal nSize As Integer, _
                                ByVal nQty As Integer, _
                                ByVal nOffset_Index As Integer, _
                                ByVal nOffset_Data As Integer)

        CopyBytes(BitConverter.GetBytes(nID), bHeader, nOffset_Index + DATA_ID, 4)
        CopyBytes(BitConverter.GetBytes(nSize), bHeader, nOffset_Index + DATA_RECSIZE, 4)
        CopyBytes(BitConverter.GetBytes(nQty), bHeader, nOffset_Index + INDEX_QTY, 4)
        CopyBytes(BitConverter.GetBytes(nOffset_Data), bHeader, nOffset_Index + DATA_OFFSET, 4)
        CopyBytes(BitConverter.GetBytes(CInt(1)), bHeader, nOffset_Index + DATA_UNKNOWN, 4)

    End Sub

    Private Function SaveSectorCrossing(ByVal nSector As UInt32, _
                                        ByVal nFPRef As Integer, _
                                        ByVal nTime_Entry As UInt32, _
                                        ByVal nTime_Exit As UInt32) As Boolean

        Dim cr As SC.Crossing
        Dim iA As Integer

        Dim scFind As New SC
        Dim scNew As SC

        ' If we are saving a crossing which has the same entry and exit time, then do not save
        If nTime_Entry = nTime_Exit AndAlso nTime_Entry <> 0 Then Return False

        ' create and fill the crossing
        cr = New SC.Crossing(nFPRef)
        cr.FPRef = nFPRef
        cr.Time_Entry = nTime_Entry
        cr.Time_Exit = nTime_Exit

        scFind.Sector = nSector

        ' search for this sector in the list. If the sector has already been added by another Flight Plan
        ' just add a crossing to the list in the SC class instance. Otherwise add a new SC class instance
        ' to the list of sector crossings, in order of the sector reference.
        iA = listSC.BinarySearch(scFind, New Compare_Sector)
        If iA < 0 Then

            scNew = New SC With {.Sector = nSector}
            scNew.Crossings.Add(cr)
            listSC.Insert(-iA - 1, scNew)

        Else

            listSC.Item(iA).Crossings.Add(cr)

        End If

        Return True

    End Function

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
