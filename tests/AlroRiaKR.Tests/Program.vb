Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

''' <summary>
''' Starts the program as MainForm.Main does and plays the user's part: it answers the message
''' boxes and dialogs the program shows and clicks the program's own controls.
''' </summary>
Public Module Program
    Public Answers As New Queue(Of String)
    Public Messages As New List(Of String)
    ''' <summary>What the user does in each next dialog the program shows.</summary>
    Public Dialogs As New Queue(Of Action(Of Form))
    Private WithEvents Answerer As New Timer With {.Interval = 50}

    Public ReadOnly Property Folder As String
        Get
            Return Support.apppath()
        End Get
    End Property

    ''' <summary>Empties the program's data beside it, as on a first start.</summary>
    Public Sub ClearData()
        For Each d In {"Diarys", "Dishes", "Foods"}
            If Directory.Exists(Folder & d) Then Directory.Delete(Folder & d, True)
            Directory.CreateDirectory(Folder & d)
        Next
        For Each f In {"SList", "Targets", "Counters"}
            If File.Exists(Folder & f) Then File.Delete(Folder & f)
        Next
    End Sub

    Private current As MainForm

    Public Function Start() As MainForm
        If current IsNot Nothing Then Quit(current)
        Messages.Clear()
        Answerer.Start()
        Dim main As New MainForm()
        main.Show()
        Application.DoEvents()
        current = main
        Return main
    End Function

    Public Sub Quit(main As MainForm)
        If Not main.IsDisposed Then main.Close()
        main.Dispose()
        Application.DoEvents()
        Answers.Clear()
        Dialogs.Clear()
        ' The USDA views keep their tables open for the life of the program; they are closed
        ' here, so the next start in this process can open them again.
        For Each view As Control In {main.USDAFl, main.USDAWt}
            Dim reader = CType(view.GetType().GetField("brUSDA", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(view), BinaryReader)
            If reader IsNot Nothing Then reader.Close()
        Next
    End Sub

    ''' <summary>Types text into SolveVex's input box and presses Finish, or Cancel for Nothing.</summary>
    Public Sub InputBoxAnswer(text As String)
        Dialogs.Enqueue(Sub(f)
                            Dim box = CType(f, InpBox)
                            If text IsNot Nothing Then box.Data = text
                            box.DialogResult = If(text Is Nothing, DialogResult.Cancel, DialogResult.OK)
                        End Sub)
    End Sub

    ''' <summary>Presses the button named by the next queued answer, or the first button.</summary>
    Private Sub Answer(sender As Object, e As EventArgs) Handles Answerer.Tick
        For Each f As Form In Application.OpenForms
            If f.GetType().Name <> "MessageBoxForm" Then
                If f.Modal AndAlso Dialogs.Count > 0 Then
                    Dialogs.Dequeue()(f)
                    Exit For
                End If
                Continue For
            End If
            Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
            Dim wanted As String = If(Answers.Count > 0, Answers.Dequeue(), "")
            For Each c As Control In f.Controls
                If TypeOf c Is Button AndAlso (wanted = "" OrElse c.Text.Replace("&", "") = wanted) Then
                    CType(c, Button).PerformClick()
                    Exit For
                End If
            Next
            Exit For
        Next
    End Sub

    ''' <summary>Clicks a control as the pen does: down, up, click.</summary>
    Public Sub Tap(c As Control)
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)
        Raise(c, "OnMouseDown", args)
        Raise(c, "OnMouseUp", args)
        Raise(c, "OnClick", args)
        Application.DoEvents()
    End Sub

    Public Sub Raise(c As Object, method As String, args As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(c, {args})
    End Sub

    ''' <summary>Closes a shown pop-up menu as a tap outside it does.</summary>
    Public Sub CloseMenuSoon(menu As Menu)
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    closer.Stop()
                                    Dim tracker = GetType(Menu).GetField("tracker", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(menu)
                                    tracker.GetType().GetMethod("Deactivate", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(tracker, Nothing)
                                End Sub
        closer.Start()
    End Sub

    ''' <summary>Selects one row alone, as a tap on the list does.</summary>
    Public Sub Pick(list As ListView, item As ListViewItem)
        For Each it As ListViewItem In list.Items
            If it IsNot item Then it.Selected = False
        Next
        item.Selected = True
        Application.DoEvents()
    End Sub

    ''' <summary>The row whose text, trimmed, is the given text.</summary>
    Public Function Row(list As ListView, text As String) As ListViewItem
        For Each it As ListViewItem In list.Items
            If it.Text.Trim() = text Then Return it
        Next
        Return Nothing
    End Function
End Module
