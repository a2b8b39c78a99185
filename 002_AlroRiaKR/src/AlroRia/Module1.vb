' Holds the application's shared state as module-level globals, plus helpers the forms call
' directly. The AppArg targets and fudge values are kept as fourteen one-field records in a
' "Targets" database. LoadAppArgs reads them, or sets defaults and writes them through SaveAppArgs
' when the open fails, so both methods must keep the same record order. CreateProcess from
' coredll.dll launches other programs. SortWrapper and its comparer let SortList reorder ListView
' rows by one column's text and optionally reselect a row whose text matches a path.
Imports AlroRia.KR
Imports system.drawing
Imports System.Runtime.InteropServices
Imports System.Reflection

Namespace Global.AlroRia
Module Module1
    Public BImagedata As ImageList
    Public FoodPicsData As ImageList
    Public FoodPicsSMData As ImageList
    Public shopobject As KR.shopper
    Public diaryobject As KR.Diarys
    Public dishobject As KR.Dishs
    ''' <summary>
    ''' Each of these two arrays is declared with upper bound 8, so it has nine slots, indexes 0
    ''' through 8.
    ''' </summary>
    Public FoodObjects(8) As KR.FoodItem
    Public ModNames(8) As String
    Public inpobject As Microsoft.WindowsCE.Forms.InputPanel
    Public AppArg As KR.AppArgs
    Public MasterHelpIcon As PictureBox
    Public CatNames() As String
    Public CatIDs() As Integer
    Public CatIcons() As Integer
    Public FoodClip As KR.FoodItem
    Public ModClip As KR.FoodItem
    Public CurEdit As KR.FoodItem
    Public ModIndex As Integer
    Public LastMod As Integer
    Public swaped As Integer
    Public EXPLevel As Integer
    ''' <summary>
    ''' Does nothing unless SolveVex.Game.AutoPid is True. Any exception, such as inpobject
    ''' still being Nothing, is swallowed and leaves the input panel as it was.
    ''' </summary>
    Public Sub showinp()
        If SolveVex.Game.AutoPid = False Then Exit Sub
        Try
            If inpobject.Enabled = False Then inpobject.Enabled = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors showinp: it only acts when SolveVex.Game.AutoPid is True, and any exception leaves
    ''' the input panel's state unchanged.
    ''' </summary>
    Public Sub hideinp()
        If SolveVex.Game.AutoPid = False Then Exit Sub
        Try
            If inpobject.Enabled = True Then inpobject.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sequential layout keeps the four fields in declaration order, matching the block
    ''' CreateProcess fills in; Process and Thread are the handles later passed to CloseHandle.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Class ProcessInfo
        Public Process As Integer
        Public Thread As Integer
        Public ProcessID As Integer
        Public ThreadID As Integer
    End Class

    ''' <summary>
    ''' Windows CE entry point in coredll.dll; the byte array fills the startup-info slot, and the
    ''' ProcessInfo instance receives the new process and thread handles and ids.
    ''' </summary>
    Private Declare Function CreateProcess Lib "coredll.Dll" (ByVal _
strImageName As String, ByVal strCmdLine As String, _
ByVal pProcessAttributes As IntPtr, ByVal pThreadAttributes As _
IntPtr, ByVal bInheritsHandle As Integer, ByVal dwCreationFlags As _
Integer, ByVal pEnvironment As IntPtr, ByVal pCurrentDir As IntPtr, _
ByVal bArray() As Byte, ByVal oProc As ProcessInfo) As Integer
    Private Declare Function CloseHandle Lib "coredll.Dll" (ByVal hObject As Integer) As Integer
    ''' <summary>
    ''' Picks the precision by size, so small amounts keep decimals and large ones don't: 0.0005
    ''' gives "0", 0.25 gives ".25" with no leading zero, 3.14 gives "3.1", and 12.6 rounds to a
    ''' whole number. Any negative value also returns "0".
    ''' </summary>
    Public Function cvtdisplay(ByVal tval As Single) As String
        If tval < 0.001 Then
            Return "0"
        ElseIf tval < 1.0F Then
            Return Format(tval, ".##")
        ElseIf tval < 10.0F Then
            Return Format(tval, "0.#")
        Else
            Return Format(tval, "0.")
        End If
    End Function

    ''' <summary>
    ''' Records 1 to 7 hold the seven ...Targ values and records 8 to 14 hold the ...Fudge values in
    ''' the same order, each as field 0.
    ''' </summary>
    Public Sub LoadAppArgs()
        Dim ladb As New SolveVex.KRDB
        Dim opret As Integer

        ' Declares one Single field per record, the same layout SaveAppArgs uses.
        ladb.AddSingleField()
        opret = ladb.OpenDatabase(SolveVex.Support.apppath() & "Targets", IO.FileMode.Open)
        ' When the open reports failure, the defaults are set and SaveAppArgs creates the file
        ' with OpenOrCreate, so later loads read these values back.
        If opret = False Then
            AppArg.CalTarg = 2400
            AppArg.ProTarg = 70
            AppArg.FatTarg = 70
            AppArg.CrbTarg = 240
            AppArg.FibTarg = 30
            AppArg.SodTarg = 2400
            AppArg.ChoTarg = 250
            AppArg.CalFudge = 0
            AppArg.ProFudge = 0
            AppArg.FatFudge = 0
            AppArg.CrbFudge = 0
            AppArg.FibFudge = 0
            AppArg.SodFudge = 0
            AppArg.ChoFudge = 0
            SaveAppArgs()
            Exit Sub
        End If

        ' Each ReadRecord loads one record into the field buffer, so SngField(0) has to be read
        ' before the next ReadRecord.
        ladb.ReadRecord(1)
        AppArg.CalTarg = ladb.SngField(0)
        ladb.ReadRecord(2)
        AppArg.ProTarg = ladb.SngField(0)
        ladb.ReadRecord(3)
        AppArg.FatTarg = ladb.SngField(0)
        ladb.ReadRecord(4)
        AppArg.CrbTarg = ladb.SngField(0)
        ladb.ReadRecord(5)
        AppArg.FibTarg = ladb.SngField(0)
        ladb.ReadRecord(6)
        AppArg.SodTarg = ladb.SngField(0)
        ladb.ReadRecord(7)
        AppArg.ChoTarg = ladb.SngField(0)
        ladb.ReadRecord(8)
        AppArg.CalFudge = ladb.SngField(0)
        ladb.ReadRecord(9)
        AppArg.ProFudge = ladb.SngField(0)
        ladb.ReadRecord(10)
        AppArg.FatFudge = ladb.SngField(0)
        ladb.ReadRecord(11)
        AppArg.CrbFudge = ladb.SngField(0)
        ladb.ReadRecord(12)
        AppArg.FibFudge = ladb.SngField(0)
        ladb.ReadRecord(13)
        AppArg.SodFudge = ladb.SngField(0)
        ladb.ReadRecord(14)
        AppArg.ChoFudge = ladb.SngField(0)
        ladb.CloseDatabase()

    End Sub

    ''' <summary>
    ''' Writes the fourteen values in the same record order that LoadAppArgs reads; changing one
    ''' order without the other would shift every value. If the open fails, nothing is saved and no
    ''' error is raised.
    ''' </summary>
    Public Sub SaveAppArgs()
        Dim sadb As New SolveVex.KRDB
        Dim opret As Integer

        sadb.AddSingleField()
        opret = sadb.OpenDatabase(SolveVex.Support.apppath() & "Targets", IO.FileMode.OpenOrCreate)
        If opret = False Then Exit Sub

        ' SetField fills the buffer and WriteCurrentRecord stores it at the given record number,
        ' so each pair must stay together and in this order.
        sadb.SetField(0, AppArg.CalTarg)
        sadb.WriteCurrentRecord(1)
        sadb.SetField(0, AppArg.ProTarg)
        sadb.WriteCurrentRecord(2)
        sadb.SetField(0, AppArg.FatTarg)
        sadb.WriteCurrentRecord(3)
        sadb.SetField(0, AppArg.CrbTarg)
        sadb.WriteCurrentRecord(4)
        sadb.SetField(0, AppArg.FibTarg)
        sadb.WriteCurrentRecord(5)
        sadb.SetField(0, AppArg.SodTarg)
        sadb.WriteCurrentRecord(6)
        sadb.SetField(0, AppArg.ChoTarg)
        sadb.WriteCurrentRecord(7)
        sadb.SetField(0, AppArg.CalFudge)
        sadb.WriteCurrentRecord(8)
        sadb.SetField(0, AppArg.ProFudge)
        sadb.WriteCurrentRecord(9)
        sadb.SetField(0, AppArg.FatFudge)
        sadb.WriteCurrentRecord(10)
        sadb.SetField(0, AppArg.CrbFudge)
        sadb.WriteCurrentRecord(11)
        sadb.SetField(0, AppArg.FibFudge)
        sadb.WriteCurrentRecord(12)
        sadb.SetField(0, AppArg.SodFudge)
        sadb.WriteCurrentRecord(13)
        sadb.SetField(0, AppArg.ChoFudge)
        sadb.WriteCurrentRecord(14)
        sadb.CloseDatabase()
    End Sub
    ''' <summary>
    ''' The path is handed to iexplore.exe as its command line. The return value is not checked,
    ''' and the process and thread handles in the process info are closed.
    ''' </summary>
    Public Sub runie(ByVal tpath As String)
        Dim tproc As New ProcessInfo
        CreateProcess("iexplore.exe", tpath, _
IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, _
New Byte(128) {}, tproc)
        CloseHandle(tproc.Process)
        CloseHandle(tproc.Thread)
    End Sub
    ''' <summary>
    ''' Works the same way as runie but with the caller's executable and argument string. The
    ''' creation flags are zero, and both handles are closed at once, so the caller gets nothing to
    ''' wait on or track.
    ''' </summary>
    Public Sub runprog(ByVal tfile As String, ByVal targ As String)
        Dim tproc As New ProcessInfo
        CreateProcess(tfile, targ, IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, New Byte(128) {}, tproc)
        CloseHandle(tproc.Process)
        CloseHandle(tproc.Thread)
    End Sub

    ''' <summary>
    ''' Converts the code-base URI of the running assembly to a local path and drops the file name;
    ''' the result has no trailing separator.
    ''' </summary>
    Public Function apppath() As String
        Dim codeBase As String = [Assembly].GetExecutingAssembly().GetName.CodeBase
        Return IO.Path.GetDirectoryName(New Uri(codeBase).LocalPath)
    End Function

    ''' <summary>
    ''' Returns the last path segment: "\Data\Foods\bread.db" gives "bread.db", a name with no
    ''' separator comes back unchanged, and a path ending in a separator gives an empty string.
    ''' </summary>
    Public Function GetFile(ByVal Filename As String) As String
        'Strip off just the filename without path information
        If Filename.Length = 0 Then Return ""
        ' Paths listed by the file system here may use "/" between folders.
        Filename = Filename.Replace("/", "\")
        If (InStr(Filename, "\") = 0) Then
            Return Filename
        Else
            Dim Key() As String
            Key = Filename.Split("\"c)
            Return Key(Key.GetUpperBound(0))
        End If
    End Function


    ''' <summary>
    ''' Any exception from the registration check, not only a failed check, yields False.
    ''' </summary>
    Function CheckReg(ByVal key As String) As Boolean
        Try
            Return InTheHand.Registration.Check(SolveVex.Game.rpn, key)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Pairs a ListView row with the column to sort on, so the comparer can read the key; the
    ''' wrapped item is the same row object that SortList re-adds.
    ''' </summary>
    Class SortWrapper

        Friend sortItem As ListViewItem
        Friend sortColumn As Integer

        Public Sub New(ByVal Item As ListViewItem, ByVal iColumn As Integer)
            sortItem = Item
            sortColumn = iColumn
        End Sub

        ''' <summary>
        ''' Throws if sortColumn is beyond the row's subitems.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Return sortItem.SubItems(sortColumn).Text
            End Get
        End Property

        Class SortComparer
            Implements IComparer

            Private ascending As Boolean
            Public Sub New(ByVal asc As Boolean)
                Me.ascending = asc
            End Sub

            ''' <summary>
            ''' Compares the column text as strings, so numbers sort by character, and "10" comes
            ''' before "9". Multiplying by -1 reverses the result for descending order.
            ''' </summary>
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
                Dim ix As SortWrapper = CType(x, SortWrapper)

                Dim iy As SortWrapper = CType(y, SortWrapper)

                Dim ValX As String
                Dim ValY As String
                ValX = ix.sortItem.SubItems(ix.sortColumn).Text
                ValY = iy.sortItem.SubItems(iy.sortColumn).Text


                Return ValX.CompareTo(ValY) * IIf(ascending, 1, -1)
            End Function



        End Class

    End Class

    ''' <summary>
    ''' Wraps every row, sorts the wrappers, then clears the list and re-adds the rows in sorted
    ''' order; the return value is always -1. The sort is not guaranteed to keep the relative order
    ''' of rows with equal text.
    ''' </summary>
    Public Function SortList(ByRef tlistview As ListView, ByVal SortCol As Integer, ByVal SortAsc As Boolean) As Integer
        Dim lcount As Integer
        lcount = tlistview.Items.Count

        Dim arrItems As New ArrayList

        Dim i As Integer
        For i = 0 To lcount - 1
            arrItems.Add(New SortWrapper(tlistview.Items(i), SortCol))
        Next

        arrItems.Sort(0, arrItems.Count, New SortWrapper.SortComparer(SortAsc))

        tlistview.Items.Clear()
        For i = 0 To lcount - 1
            tlistview.Items.Add(CType(arrItems(i), SortWrapper).sortItem)
        Next


        arrItems.Clear()

        Return -1
    End Function
    ''' <summary>
    ''' Sorts as the other overload does, then selects the row whose SelectCol text matches
    ''' SelectText after path normalising and returns its index, or -1 if none matched. If several
    ''' rows match, the last one wins, because the loop keeps overwriting ci.
    ''' </summary>
    Public Function SortList(ByRef tlistview As ListView, ByVal SortCol As Integer, ByVal SortAsc As Boolean, ByVal SelectCol As Integer, ByVal SelectText As String) As Integer
        Dim ci As Integer

        Dim lcount As Integer
        lcount = tlistview.Items.Count
        ci = -1

        Dim arrItems As New ArrayList

        Dim i As Integer

        Dim caneval As Integer = 1
        For i = 0 To lcount - 1
            arrItems.Add(New SortWrapper(tlistview.Items(i), SortCol))
        Next

        arrItems.Sort(0, arrItems.Count, New SortWrapper.SortComparer(SortAsc))

        tlistview.Items.Clear()
        For i = 0 To lcount - 1
            tlistview.Items.Add(CType(arrItems(i), SortWrapper).sortItem)
            If caneval = 1 Then
                Try
                    ' Since the list was cleared, i is also the index of the item just added. If
                    ' SelectCol is out of range, matching stops for the rest of the list. Paths
                    ' listed by the file system here may use "/" where the code built "\".
                    If SamePath(SelectText) = SamePath(tlistview.Items(i).SubItems(SelectCol).Text) Then
                        ci = i
                    End If
                Catch
                    caneval = 0
                End Try
            End If
        Next
        If ci > -1 Then
            tlistview.Items(ci).Selected = True
            arrItems.Clear()
            Return ci
        Else
            arrItems.Clear()
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Turns forward slashes into backslashes, then collapses doubled backslashes in one pass:
    ''' "a//b" becomes "a\\b" and then "a\b".
    ''' </summary>
    Private Function SamePath(ByVal text As String) As String
        Return text.Replace("/", "\").Replace("\\", "\")
    End Function

    ''' <summary>
    ''' Builds a name of letters, digits and underscores. A first character that is not an ASCII
    ''' letter becomes "A", and any later character that is not an ASCII letter or digit becomes
    ''' "_". For example, "1 kg/day" becomes "A_kg_day".
    ''' </summary>
    Public Function CleanText(ByVal inptext As String) As String
        Dim tstring As String
        Dim cstring As String
        Dim casc As Integer

        Dim i As Integer
        For i = 1 To inptext.Length
            cstring = Mid(inptext, i, 1)
            casc = Asc(cstring)
            If i = 1 Then
                If (casc > 64 And casc < 91) Or (casc > 96 And casc < 123) Then
                    tstring += cstring
                Else
                    tstring += "A"
                End If
            Else
                If (casc > 64 And casc < 91) Or (casc > 96 And casc < 123) Or (casc > 47 And casc < 58) Then
                    tstring += cstring
                Else
                    tstring += "_"
                End If
            End If
        Next
' Replace works in one pass, so "a___b" only shrinks to "a__b"; the jump repeats until no doubled
' underscore is left, giving "a_b".
lacl:
        tstring = Replace(tstring, "__", "_")
        If InStr(tstring, "__") > 0 Then GoTo lacl
        Return tstring
    End Function


End Module
End Namespace
