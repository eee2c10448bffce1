' Stand-in for the companion analysis program ("ktec", 株てくてく), a host that isn't rebuilt here.
' It sends the program its auto-trade signals and keeps the stock table the program reads:
'
'   mono SignalSender.exe send Field=value ...
'       sends ONE mailslotautodealdata record to \\.\mailslot\calvafen\autodeal through the
'       mailslot stand-in (CreateFile, WriteFile, CloseHandle). Fields not given are 0;
'       TickDateTime takes a date ("yyyy/MM/dd HH:mm:ss"), TickPrice a number. Exit code as
'       MailslotAutoDealSendData: 0 sent, 1 no reader on the slot, 2 write failed, 3 close failed.
'   mono SignalSender.exe ktec DIR code:name:unit ...
'       writes DIR/ktec.sys and DIR/ktec.fin, the fixed-length record files that ktecsystem
'       reads, for the given codes (ascending order is kept as ktec keeps it).

Module Program
    Private Const SlotName As String = "\\.\mailslot\calvafen\autodeal"
    Private Const GENERIC_WRITE As Integer = &H40000000
    Private Const FILE_SHARE_READ As Integer = 1
    Private Const OPEN_EXISTING As Integer = 3
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Private Const INVALID_HANDLE_VALUE As Integer = -1

    ' The record the analysis program sends: the same 80-byte layout as Module1's structure.
    Public Structure mailslotautodealdata
        Dim MsgId As Integer
        Dim MultisystemId As Integer
        Dim DscrCd As Integer
        Dim OderType As Integer
        Dim DealType As Integer
        Dim MarketCd As Integer
        Dim MgnMaturityCd As Integer
        Dim OrderDayType As Integer
        Dim OrderValue As Integer
        Dim OrderPriceId As Integer
        Dim ExecCondCd As Integer
        Dim MarketOrderKbn As Integer
        Dim AccountCd As Integer
        Dim TickDateTime As Double
        Dim TickPrice As Single
        Dim CalvaFenNo As Integer
        Dim EndId As Integer
    End Structure

    ' ktec.sys: a header record (code 1), then one record per stock, ascending by code.
    Public Structure kabusys
        Dim meigaracode As Integer
        Dim meigaraid As Short
        Dim jyoujyoucode As Short
        Dim jyoujyousyubetucode As Short
        Dim gyousyucode As Short
        Dim meigararank As Short
        <VBFixedString(16)> Dim meigara As String
        Dim delete As Boolean
        <VBFixedString(16)> Dim yobi As String
    End Structure

    Public Structure kabusys1
        Dim meigaracode As Integer
        Dim meigaraid As Short
        Dim firstfile As Short
        Dim currentfile As Short
        Dim currentrecode As Short
        Dim sinyoufirstfile As Short
        Dim sinyoucurrentfile As Short
        Dim limitday As Date
        Dim version As Short
        <VBFixedString(8)> Dim limitday2 As String
        <VBFixedString(14)> Dim yobi As String
    End Structure

    ' ktec.fin: a header record holding the record count (itself included), then one per stock.
    Public Structure kabufin1
        Dim meigarafincount As Short
        Dim yobi0 As Short
        Dim yobi1 As Single
        Dim yobi2 As Single
        Dim yobi3 As Single
        Dim yobi4 As Single
        Dim yobi5 As Single
        Dim yobi6 As Single
        Dim yobi7 As Single
        Dim yobi8 As Single
        Dim yobi9 As Single
    End Structure

    Public Structure kabufin
        Dim meigaracode As Integer
        Dim hakkouzumikabusikisu As Single
        Dim hitokabuhaitou As Single
        Dim hitokaburieki As Single
        Dim hitokabukabunusisihon As Single
        Dim kabunusisihonhiritsu As Single
        Dim kabunusisihonriekiritsu As Single
        Dim sousisanriekiritsu As Single
        Dim kessanzuki As Single
        Dim tanikabu As Single
    End Structure

    Function Main(ByVal args As String()) As Integer
        If args.Length >= 1 AndAlso args(0) = "send" Then Return Send(args)
        If args.Length >= 2 AndAlso args(0) = "ktec" Then Return WriteKtec(args)
        Console.Error.WriteLine("usage: SignalSender send Field=value ... | SignalSender ktec DIR code:name:unit ...")
        Return 9
    End Function

    Private Function Send(ByVal args As String()) As Integer
        Dim record As New mailslotautodealdata
        Dim boxed As ValueType = record
        For Each arg In args.Skip(1)
            Dim parts = arg.Split("="c)
            Dim field = GetType(mailslotautodealdata).GetField(parts(0))
            If field Is Nothing Then
                Console.Error.WriteLine("unknown field " & parts(0))
                Return 9
            End If
            If field.FieldType Is GetType(Double) Then
                field.SetValue(boxed, CDate(parts(1)).ToOADate())
            Else
                field.SetValue(boxed, Convert.ChangeType(parts(1), field.FieldType, Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        record = DirectCast(boxed, mailslotautodealdata)
        Dim written As Integer
        Dim handle = CreateFile(SlotName, GENERIC_WRITE, FILE_SHARE_READ, 0, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, -1)
        If handle = INVALID_HANDLE_VALUE Then Return 1
        Dim result = 0
        If WriteFile(handle, record, Runtime.InteropServices.Marshal.SizeOf(GetType(mailslotautodealdata)), written, 0) = 0 Then result = 2
        If CloseHandle(handle) = 0 Then result = 3
        Return result
    End Function

    Private Function WriteKtec(ByVal args As String()) As Integer
        Dim folder = args(1)
        Dim stocks = args.Skip(2).Select(Function(a) a.Split(":"c)).OrderBy(Function(p) CInt(p(0))).ToList()
        Dim sysPath = Path.Combine(folder, "ktec.sys")
        Dim finPath = Path.Combine(folder, "ktec.fin")
        If File.Exists(sysPath) Then File.Delete(sysPath)
        If File.Exists(finPath) Then File.Delete(finPath)

        Dim fn = FreeFile()
        Dim first As New kabusys1 With {.meigaracode = 1, .limitday = Today, .limitday2 = Format(Today, "yyyyMMdd"), .yobi = ""}
        FileOpen(fn, sysPath, OpenMode.Random, OpenAccess.Write, , Len(first))
        FilePut(fn, first, 1)
        Dim stock As kabusys
        For i = 0 To stocks.Count - 1
            stock = New kabusys With {.meigaracode = CInt(stocks(i)(0)), .meigaraid = CShort(i + 1), .meigara = stocks(i)(1), .yobi = ""}
            FilePut(fn, stock, i + 2)
        Next
        FileClose(fn)

        Dim header As New kabufin1 With {.meigarafincount = CShort(stocks.Count + 1)}
        fn = FreeFile()
        FileOpen(fn, finPath, OpenMode.Random, OpenAccess.Write, , Len(header))
        FilePut(fn, header, 1)
        For i = 0 To stocks.Count - 1
            Dim fin As New kabufin With {.meigaracode = CInt(stocks(i)(0)), .tanikabu = CSng(stocks(i)(2))}
            FilePut(fn, fin, i + 2)
        Next
        FileClose(fn)
        Return 0
    End Function
End Module
