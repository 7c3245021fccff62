''' <summary>Makes card data for tests: a port of the shared card generator gen_card.py (its header
''' documents the layout). Write gives the same files as "gen_card.py [--model M] [--password CODE] DIR
''' a.jpg b.jpg" with a.jpg/b.jpg = Jpegs (64x48, solid red, solid blue); AviTemplate its --template.</summary>
Public Module CardMaker

    Private Const ENDER As Long = &H11223344, KEY As Long = &H1234ABCD, WRCNT = 7, FPS = 11
    Private Const REC_PER_FRAME = 2, FRAMES_PER_BLOCK = 22, FRAME_W = 64, FRAME_H = 48

    Private Function T(hh As Integer, mm As Integer, Optional ss As Integer = 0) As Integer ' a clock time on 2024-05-17
        Return hh * 3600 + mm * 60 + ss
    End Function

    ' power on, power off, metres, idle s, speeding s, counts (speeding, safe, shock, switch),
    ' max/avg km/h, model 4: DSM counts (+48..+60) and byte counts (+76..+79)
    Private ReadOnly TRIPS As Integer()() = {
        New Integer() {T(10, 15), T(10, 45, 30), 12345, 125, 65, 2, 1, 1, 0, 62, 35, 1, 0, 2, 0, 0, 1, 0, 1, 2, 0, 255},
        New Integer() {T(13, 0), T(14, 10, 20), 45678, 3725, 0, 0, 0, 0, 1, 80, 41, 0, 1, 0, 2, 1, 0, 1, 0, 0, 3, 0}}
    ' kind (model 3, model 4), time, {lat ddmm, ss*100, lon ddmm, ss*100} or Nothing, X/Y/Z, km/h or Nothing
    Private ReadOnly EVENTS As Object()() = {
        New Object() {1, 1, T(10, 20, 25), New Integer() {3541, 1000, 13945, 2000}, New Integer() {-300, 400, 0}, 55}, ' shock
        New Object() {3, 4, T(13, 30), New Integer() {3540, 0, 13944, 5000}, New Integer() {10, -5, 100}, 0}} ' manual switch
    Private ReadOnly PARK_EVENTS As Object()() = {
        New Object() {2, 2, T(11, 30, 5), Nothing, New Integer() {120, -80, 90}, Nothing}} ' shock while parked

    Private _jpegs As Byte()()

    ''' <summary>The two JPEG frames: 64x48, solid red then solid blue.</summary>
    Public ReadOnly Property Jpegs As Byte()()
        Get
            If _jpegs Is Nothing Then _jpegs = {MakeJpeg(Color.Red), MakeJpeg(Color.Blue)}
            Return _jpegs
        End Get
    End Property

    Private Function MakeJpeg(c As Color) As Byte()
        Using bmp As New Bitmap(FRAME_W, FRAME_H), g = Graphics.FromImage(bmp), ms As New MemoryStream
            g.Clear(c)
            bmp.Save(ms, Imaging.ImageFormat.Jpeg)
            Return ms.ToArray()
        End Using
    End Function

    ' struct.pack_into("<" & fmt): b/B 1 byte, h/H 2, i/I 4, q 8, x a zero byte (takes no value), a count
    ' repeats the next letter. Array values are spread, a String as its ASCII bytes.
    Private Sub Put(b As Byte(), fmt As String, off As Integer, ParamArray v() As Object)
        Dim vals As New List(Of Long)
        For Each o In v
            If TypeOf o Is String Then o = Text.Encoding.ASCII.GetBytes(CStr(o))
            If TypeOf o Is Collections.IEnumerable Then
                For Each x In DirectCast(o, Collections.IEnumerable) : vals.Add(CLng(x)) : Next
            Else
                vals.Add(CLng(o))
            End If
        Next
        Dim k = 0, rep = 0
        For Each c In fmt
            If Char.IsDigit(c) Then rep = rep * 10 + AscW(c) - 48 : Continue For
            Dim size = If(c = "q"c, 8, If(Char.ToLower(c) = "i"c, 4, If(Char.ToLower(c) = "h"c, 2, 1)))
            For r = 1 To Math.Max(rep, 1)
                Dim x = 0L
                If c <> "x"c Then x = vals(k) : k += 1
                For j = 0 To size - 1 : b(off + j) = CByte((x >> (8 * j)) And &HFF) : Next
                off += size
            Next
            rep = 0
        Next
    End Sub

    ' Joins a String (ASCII), a number (4-byte word) and Byte() parts.
    Private Function Cat(ParamArray parts() As Object) As Byte()
        Dim r As New List(Of Byte)
        For Each p In parts
            If TypeOf p Is String Then
                r.AddRange(Text.Encoding.ASCII.GetBytes(CStr(p)))
            ElseIf TypeOf p Is Byte() Then
                r.AddRange(DirectCast(p, Byte()))
            Else
                r.AddRange(BitConverter.GetBytes(CInt(p)))
            End If
        Next
        Return r.ToArray()
    End Function

    Private Function AddSum(b As Byte(), frm As Integer, [to] As Integer) As Long
        Dim s = 0L
        For i = frm To [to] - 4 Step 4 : s += BitConverter.ToUInt32(b, i) : Next
        Return (s + 1) And &HFFFFFFFFL
    End Function

    ' section [start, end): wr at end-12 (if given), ENDER at end-8, sum at end-4
    Private Sub Seal(b As Byte(), start As Integer, [end] As Integer, Optional wr As Integer = -1)
        If wr >= 0 Then Put(b, "I", [end] - 12, wr)
        Put(b, "I", [end] - 8, ENDER)
        Put(b, "I", [end] - 4, AddSum(b, start, [end] - 4))
    End Sub

    Private Sub Stamp(b As Byte(), off As Integer, tm As Integer)
        b(off) = 2 : Put(b, "h5B", off + 2, 2024, 5, 17, tm \ 3600, tm \ 60 Mod 60, tm Mod 60)
    End Sub

    Private Function Record(tMs As Integer, tm As Integer, k As Integer, m4 As Boolean) As Byte()
        Dim r(255) As Byte
        Put(r, "i", 24, tMs) ' encoder time ms
        Stamp(r, 40, tm)
        r(52) = 1 : Put(r, "h", 54, 40 + k Mod 20) ' speed
        r(56) = 1 ' GPS fix
        Put(r, "ii", 60, 3541, 1000 + k) : Put(r, "ii", 72, 13945, 2000 + k)
        Put(r, "hhhi", 86, 10, -5, 100, 10 * 10 + 5 * 5 + 100 * 100) ' G x/y/z, combined G squared
        If m4 Then Array.Copy(r, 86, r, 146, 10) ' parking categories read G 60 bytes later
        Return r
    End Function

    ' n.dat: header 512 bytes (model 4: 1024, the 2nd half a JUNK chunk at the start of movi), frames, idx1
    Private Function MakeBlock(n As Integer, prev As Integer, nxt As Integer, jpgs As Byte()(), t0Ms As Integer, tm As Integer, m4 As Boolean) As Byte()
        Dim hs = If(m4, 1024, 512)
        Dim payload As New List(Of Byte), idx As New List(Of Byte), chunks As New List(Of Integer())
        For f = 0 To FRAMES_PER_BLOCK - 1
            Dim j = jpgs((n + f) Mod jpgs.Length), fr = f
            If j.Length Mod 2 = 1 Then j = Cat(j, New Byte() {0}) ' keep chunks even
            Dim off = hs - 508 + payload.Count ' idx offsets count from 'movi' at 508
            payload.AddRange(Cat("00dc", j.Length, j))
            idx.AddRange(Cat("00dc", &H10, off, j.Length))
            chunks.Add({off, j.Length})
            Dim recs = Enumerable.Range(0, REC_PER_FRAME).SelectMany(Function(i) Record(t0Ms + (fr * 1000) \ FPS, tm + fr \ FPS, n * 100 + fr * 2 + i, m4)).ToArray()
            payload.AddRange(Cat("JUNK", recs.Length, recs))
        Next
        Dim idx1 = Cat("idx1", idx.Count, idx.ToArray())
        Dim mov = hs - 512 + payload.Count ' movi bytes from 512; idx1 follows them
        Dim mc = chunks.Max(Function(c) c(1)) + 8
        Dim h(hs - 1) As Byte
        Put(h, "IxxxxI", 0, &H80, &H80)
        Put(h, "hHH", 24, n, prev, nxt)
        Put(h, "I", 36, KEY)
        For Each c In If(m4, {64, 192}, {64}) ' camera-0 AVI parameters; model 4 category 7 reads +192
            ' size, us/frame, max bytes/s, frames, streams, buffer, MOVSIZ, INDXST, INDXSZ
            Put(h, "9I", c, 512 + mov + idx1.Length - 8, 1000000 \ FPS, mc * FPS, FRAMES_PER_BLOCK, 1, mc, 4 + mov, mov, idx1.Length)
            Put(h, "II4BII", c + 36, FRAME_W, FRAME_H, "MJPG", 1, FPS)
        Next
        Dim fi = If(m4, &H140, &HC0) ' front camera info
        Put(h, "ii", fi, chunks(0)(0), chunks(0)(1) + 8) ' thumbnail chunk offset, length incl. header
        Put(h, "q", fi + 24, 0) ' first rec time
        Stamp(h, fi + 32, tm) ' title time
        Put(h, "q", fi + 72, t0Ms + 2000) ' ms since chapter start
        Dim g = 466
        If m4 Then Put(h, "4BI", 512, "JUNK", 504) : g = 786 Else h(391) = 1 ' rec mode bytes (no audio)
        h(g) = 12 : h(g + 2) = 8 : h(g + 4) = 110 ' G max
        Put(h, "I", hs - 8, ENDER)
        Put(h, "I", hs - 4, AddSum(h, 0, hs - 4))
        Return Cat(h, payload.ToArray(), idx1)
    End Function

    ' 312-byte event record: block bno, frames 5..15, event frame 10
    Private Sub PutEvent(b As Byte(), r As Integer, blk As Byte(), bno As Integer, tm As Integer, g2 As Integer, kmh As Integer)
        Dim mov = BitConverter.ToInt32(blk, 64 + 24) - 4
        Dim ent = Function(fr As Integer, w As Integer) BitConverter.ToInt32(blk, 512 + mov + 8 + 16 * fr + w) ' w 8: offset, 12: length
        b(r + 10) = 2 : Put(b, "ih", r + 12, g2, kmh) ' mode, G max squared, speed
        Put(b, "21H", r + 18, bno, Enumerable.Repeat(&HFFFF, 20)) ' blocks to join, &HFFFF ends the list
        Stamp(b, r + 60, tm)
        For k = 0 To 2 ' block, chunk offset, idx1 offset, chunk length
            Dim fr = 5 + 5 * k
            Put(b, "hhiii", r + 72 + 40 * k, bno, 0, ent(fr, 8), 16 * fr, ent(fr, 12) + 8)
        Next
        Put(b, "iii", r + 128, ent(10, 8), 160, ent(10, 12) + 8)
        Put(b, "q", r + 104, 5000) : Put(b, "q", r + 144, 5450) : Put(b, "q", r + 184, 5900)
    End Sub

    Private Sub TripLog(b As Byte(), base As Integer, size As Integer, m4 As Boolean)
        Dim rs = If(m4, 80, 68), first = If(m4, 304, 80)
        Put(b, "hh", base + 4, 0, TRIPS.Length)
        For k = 0 To TRIPS.Length - 1
            Dim tr = TRIPS(k), r = base + first + rs * k
            Stamp(b, r, tr(0)) : Stamp(b, r + 12, tr(1))
            Put(b, "iii4h", r + 24, tr.Skip(2).Take(7))
            If m4 Then
                Put(b, "7h", r + 48, tr.Skip(11).Take(7)) : b(r + 63) = 1 : Put(b, "hh", r + 68, tr(9), tr(10)) : Put(b, "4B", r + 76, tr.Skip(18))
            Else
                Put(b, "hh", r + 62, tr(9), tr(10)) : b(r + 67) = 1
            End If
        Next
        Put(b, "I", base + size - 4, AddSum(b, base, base + size - 4))
    End Sub

    Private Sub EventLog(b As Byte(), base As Integer, evs As Object()(), m4 As Boolean)
        Put(b, "hh", base + 4, 0, evs.Length)
        For k = 0 To evs.Length - 1
            Dim e = evs(k), r = base + 272 + 76 * k, acc As Integer() = e(4)
            b(r) = If(m4, e(1), e(0)) : Stamp(b, r + 4, e(2))
            If e(3) IsNot Nothing Then b(r + 16) = 1 : Put(b, "iiBxxxiiB", r + 20, e(3)(0), e(3)(1), "N", e(3)(2), e(3)(3), "E")
            Put(b, "hhhi", r + 46, acc, acc.Sum(Function(a) a * a))
            If e(5) IsNot Nothing Then b(r + 56) = 1 : Put(b, "h", r + 58, e(5))
        Next
        Put(b, "I", base + 76284, AddSum(b, base, base + 76284))
    End Sub

    ' file table: start, end, data offset, +20 = 1
    Private Sub FileTable(b As Byte(), base As Integer, blocks As Dictionary(Of Integer, Byte()))
        For Each n In blocks.Keys
            Put(b, "qqiB", base + 24 * n, 1000000 + n * 2000, 1002000 + n * 2000, 0, 1)
        Next
    End Sub

    Private Function System3(chapters As Integer()(), blocks As Dictionary(Of Integer, Byte())) As Byte()
        Dim b(&H46400 - 1) As Byte
        Put(b, "Ih", 0, &H80, 4095) ' max file number (wrap point)
        Put(b, "hh", 20, 0, chapters.Length) ' first chapter slot, chapter count
        Put(b, "I", 36, KEY)
        For slot = 0 To chapters.Length - 1
            Dim c = chapters(slot)
            Put(b, "hhhBB", 176 + 8 * slot, c(0), c(1), c(1) - c(0) + 1, 1, 0)
        Next
        FileTable(b, 8176, blocks)
        Put(b, "I", 106484, WRCNT) : Put(b, "I", 106492, AddSum(b, 0, 106492))
        Seal(b, &H1A000, &H1AE00, WRCNT) ' switch events: 0 records
        Put(b, "Ihh", &H1AE00, &H80, 0, 1) ' G/shock events: one record @16
        PutEvent(b, &H1AE00 + 16, blocks(2), 2, T(10, 20, 25), 250000, 55)
        Seal(b, &H1AE00, &H22800, WRCNT)
        Seal(b, &H22800, &H23000, WRCNT) ' third event table
        TripLog(b, &H23000, &H10A00, False)
        EventLog(b, &H33A00, EVENTS, False)
        Return b
    End Function

    Private Function System4(chapters As Integer()(), park As Integer()(), blocks As Dictionary(Of Integer, Byte())) As Byte()
        Const A = &H18200, P = A + &H4000, SW = P + &H4000, SH = SW + 3584, SP = SH + &H7C00, SO = SP + &H7C00
        Const TL = SO + 2048, TE = TL + 120320, PL = TE + 76288, PE = PL + 90112
        Dim b(PE + 76288 - 1) As Byte
        Put(b, "Ihh", 0, &H80, 0, 4095) ' min/max file number (wrap)
        Put(b, "I", 32, KEY)
        FileTable(b, 496, blocks)
        Seal(b, 0, A, WRCNT)
        For Each base In {A, P} ' +4/+6 min/max file, +24 first slot, +26 count
            Dim chs = If(base = A, chapters, park)
            Put(b, "Ihh", base, &H80, 0, 4095) : Put(b, "hh", base + 24, 0, chs.Length)
            For slot = 0 To chs.Length - 1 ' 16-byte entries @368: start, end, files, permit
                Dim c = chs(slot)
                Put(b, "hhhB", base + 368 + 16 * slot, c(0), c(1), c(1) - c(0) + 1, 1)
            Next
            Seal(b, base, base + &H4000, WRCNT)
        Next
        Dim section = Sub(base As Integer, size As Integer, ev As Integer())
                          Put(b, "Ihh", base, &H80, 0, If(ev Is Nothing, 0, 1))
                          If ev IsNot Nothing Then PutEvent(b, base + 528, blocks(ev(0)), ev(0), ev(1), ev(2), ev(3))
                          Seal(b, base, base + size, WRCNT)
                      End Sub
        section(SW, 3584, Nothing)
        section(SH, &H7C00, {2, T(10, 20, 25), 250000, 55})
        section(SP, &H7C00, {4, T(11, 30, 5), 28900, 0})
        section(SO, 2048, Nothing)
        TripLog(b, TL, 120320, True)
        EventLog(b, TE, EVENTS, True)
        Put(b, "hh", PL + 4, 0, 1) ' parking session: IG off to IG on (reason 2), 1 shock
        Stamp(b, PL + 96, T(10, 46)) : Stamp(b, PL + 108, T(12, 59, 30)) : b(PL + 124) = 2 : Put(b, "h", PL + 136, 1)
        Put(b, "I", PL + 90108, AddSum(b, PL, PL + 90108))
        EventLog(b, PE, PARK_EVENTS, True)
        Return b
    End Function

    Private Function Setup(model As Integer, code As String) As Byte()
        Dim m4 = model = 4
        Dim P = If(m4, &H7A00, &H1A00), L = If(m4, &H7C00, &H1C00), S = If(m4, &HA200, &H4200), E = If(m4, &HA400, &H4400)
        Dim sb(E - 1) As Byte
        Put(sb, "I", 0, &H80) : sb(16) = CByte(model) : sb(168) = 5 : sb(169) = 1
        If m4 Then sb(12) = 16 : sb(14) = 1 ' sub-model 1
        Dim pw(&H1FF) As Byte, wr = 1
        If code IsNot Nothing Then ' as the settings dialog's password button, then the save on closing
            Dim vals = code.ToUpper().Select(Function(c) If(Char.IsDigit(c), AscW(c) - 48, AscW(c) - 55)).ToArray() ' 0-9, A-Z -> 10..35
            ' gen_card.py fills the block with Python's random.Random(code).randbytes(&H200); any
            ' deterministic filler does, as only the bytes set from it below carry meaning.
            Dim rnd As New Random(((vals(0) * 36 + vals(1)) * 36 + vals(2)) * 36 + vals(3))
            rnd.NextBytes(pw)
            Put(pw, "I", &H1F4, KEY Xor BitConverter.ToUInt32(pw, &H194) Xor BitConverter.ToUInt32(pw, &HC8))
            pw(&H19) = &H55 Xor pw(&H14) Xor pw(&H15) ' on/off byte: &H55 = on
            Dim dst = {&H76, &HDB, &H1BC, &H1C7}, src = {&H12E, &H16, &H6E, &HEA}
            For k = 0 To 3 : pw(dst(k)) = vals(k) Xor pw(src(k)) Xor pw(&H15) : Next
            wr = 2 ' the save stamps write count + 1
            Dim lg = L + &H70 ' log ring slot 0, count 1, kind 8 = password
            Stamp(sb, lg, T(9, 0)) : sb(lg + 12) = 8
            sb(lg + 10) = vals(0) : sb(lg + 11) = vals(1) : sb(lg + 14) = vals(2) : sb(lg + 15) = vals(3)
            Array.Copy(sb, 24, sb, lg + 16, 80) : Put(sb, "h", L + 6, 1)
        Else
            Put(pw, "I", &H1F4, KEY) ' key = words +&H1F4 ^ +&H194 ^ +&HC8; off
        End If
        Put(pw, "I", 0, &H80)
        Array.Copy(pw, 0, sb, P, &H200)
        Put(sb, "I", P - 12, wr) : Seal(sb, 0, P)
        Seal(sb, P, P + &H200)
        Put(sb, "I", S - 12, wr) : Put(sb, "I", S - 4, AddSum(sb, L, S - 4))
        Dim nm = Text.Encoding.Unicode.GetBytes("SYNTH-CARD") : Array.Copy(nm, 0, sb, S, nm.Length)
        Put(sb, "I", E - 12, wr) : Seal(sb, S, E)
        Return sb
    End Function

    ''' <summary>Writes a card folder for model 3 or 4; a password CODE (4 of 0-9/A-Z) switches it on.</summary>
    Public Sub Write(dir As String, model As Integer, Optional password As String = Nothing)
        Dim m4 = model = 4
        Directory.CreateDirectory(dir)
        Dim chapters As Integer()() = {New Integer() {0, 1, T(10, 20)}, New Integer() {2, 3, T(10, 20, 20)}, New Integer() {4, 4, T(10, 20, 40)}}
        If m4 Then chapters = chapters.Take(2).ToArray()
        Dim park As Integer()() = If(m4, {New Integer() {4, 5, T(11, 30)}}, New Integer()() {}) ' start block, end block, start time
        Dim blocks As New Dictionary(Of Integer, Byte())
        For Each c In chapters.Concat(park)
            For n = c(0) To c(1)
                blocks(n) = MakeBlock(n, If(n > c(0), n - 1, &HFFFF), If(n < c(1), n + 1, &HFFFF), Jpegs, (n - c(0)) * 2000, c(2) + (n - c(0)) * 2, m4)
                Dim d = Path.Combine(dir, CStr(n \ 100))
                Directory.CreateDirectory(d)
                File.WriteAllBytes(Path.Combine(d, (n Mod 100) & ".dat"), blocks(n))
            Next
        Next
        Directory.CreateDirectory(Path.Combine(dir, "1")) ' folders 0 and 1 must both exist
        Dim sys = If(m4, System4(chapters, park, blocks), System3(chapters, blocks))
        For Each nm In {"System.sys", "system.sys"} : File.WriteAllBytes(Path.Combine(dir, nm), sys) : Next
        Dim setupDat = Setup(model, password)
        For Each nm In {"Setup.dat", "setup.dat"} : File.WriteAllBytes(Path.Combine(dir, nm), setupDat) : Next
    End Sub

    ''' <summary>A 512-byte AVI header of the shape mdlAvi patches (gen_card.py --template).</summary>
    Public Function AviTemplate() As Byte()
        Dim tp(511) As Byte
        Put(tp, "4BI4B4BI4B4BI", 0, "RIFF", 0, "AVI ", "LIST", &HC0, "hdrl", "avih", 56)
        Put(tp, "I", 44, &H10) : Put(tp, "I", 56, 1)
        Put(tp, "4BI4B4BI4B4B", 88, "LIST", 116, "strl", "strh", 56, "vids", "MJPG")
        Put(tp, "I", 148, &HFFFFFFFFL)
        Put(tp, "4BII8xHH4B", 164, "strf", 40, 40, 1, 24, "MJPG")
        Put(tp, "4BI", &HD4, "JUNK", &H118)
        Put(tp, "4B4x4B", &H1F4, "LIST", "movi")
        Return tp
    End Function

End Module
