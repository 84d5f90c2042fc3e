<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens the screen through the shell's own wiring, acts as the user and answers message boxes.
''' </summary>
Friend Module Screen

    Friend Function Open(Optional ByVal edit As Action(Of XElement) = Nothing) As ShellWindow
        Dim data As XElement = XElement.Load("ShellData.xml")
        If edit IsNot Nothing Then edit(data)
        Dim window As New ShellWindow(data)
        window.Show()
        Pump()
        Return window
    End Function

    Friend Sub Pump()
        For i As Integer = 1 To 20
            Application.DoEvents()
            Thread.Sleep(5)
        Next
    End Sub

    ''' <summary>
    ''' Chooses an entry and leaves the box, which writes the choice to the bound row.
    ''' </summary>
    Friend Sub Choose(ByVal box As ComboBox, ByVal index As Integer)
        box.SelectedIndex = index
        If box.DataBindings.Count > 0 Then box.DataBindings(0).WriteValue()
        Pump()
    End Sub

    ''' <summary>
    ''' Runs the action and answers each message box it opens with Retry or OK, never Cancel, which
    ''' would end the process; gives their texts.
    ''' </summary>
    Friend Function Answering(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)()
        Dim timer As New System.Windows.Forms.Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                       texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                       box.Controls.OfType(Of Button)().First(Function(b) b.Text <> "Cancel").PerformClick()
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        Pump()
        Return texts
    End Function

End Module
