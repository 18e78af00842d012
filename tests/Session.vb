Imports System.Diagnostics
Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Text
Imports System.Threading

''' <summary>
''' One user's run of the program: clean storage, frmMain created and shown as the start makes
''' it, events raised as the controls raise them, and modal dialogs answered in order.
''' Every test body runs on one shared STA thread.
''' </summary>
Friend NotInheritable Class Session
    Implements IDisposable

    Private Shared ReadOnly Work As New BlockingCollection(Of Action)
    Private Shared ReadOnly UiThread As Thread = StartUiThread()

    Public ReadOnly Form As frmMain
    Public Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "qualedor-tests")

    Private Shared Function StartUiThread() As Thread
        Dim t As New Thread(Sub()
                                For Each item As Action In Work.GetConsumingEnumerable()
                                    item()
                                Next
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Return t
    End Function

    ''' <summary>Runs a test body on the UI thread and rethrows what it threw.</summary>
    Public Shared Sub Run(body As Action)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim
            Work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ex
                         Finally
                             done.Set()
                         End Try
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New TargetInvocationException(failure.Message, failure)
    End Sub

    ''' <summary>Starts the program; with fresh, the storage and setting.ini are removed first.</summary>
    Public Sub New(Optional fresh As Boolean = True)
        If fresh Then
            If Directory.Exists(Application.CommonAppDataPath) Then Directory.Delete(Application.CommonAppDataPath, True)
            If Directory.Exists(Folder) Then
                Process.Start("chattr", "-R -i " & Folder).WaitForExit()
                Directory.Delete(Folder, True)
            End If
        End If
        Directory.CreateDirectory(Folder)
        Form = New frmMain()
        Form.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Makes a file read-only even for root, as the read-only attribute makes it on Windows.</summary>
    Public Shared Sub Lock(file As String)
        Process.Start("chattr", "+i " & file).WaitForExit()
    End Sub

    Public Shared ReadOnly Property Storage(kind As String) As String
        Get
            Return Path.Combine(Application.CommonAppDataPath, "Grh_Data" & kind)
        End Get
    End Property

    ''' <summary>Calls a control's protected OnXxx method, as the control does on that input.</summary>
    Public Shared Sub Raise(target As Control, eventName As String, args As EventArgs)
        target.GetType().GetMethod("On" & eventName, BindingFlags.Instance Or BindingFlags.NonPublic,
                                   Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
        Application.DoEvents()
    End Sub

    ''' <summary>Selects item index of a list (or adds it to the selection) and clicks it.</summary>
    Public Shared Sub ClickItem(list As ListBox, index As Integer, Optional addToSelection As Boolean = False)
        If Not addToSelection Then list.ClearSelected()
        list.SetSelected(index, True)
        Raise(list, "Click", EventArgs.Empty)
    End Sub

    ''' <summary>Types one character into a control, as the key message reaches it.</summary>
    Public Shared Sub TypeKey(target As Control, key As Char)
        Dim args As Object() = {Message.Create(target.Handle, &H102, New IntPtr(AscW(key)), IntPtr.Zero)}
        GetType(Control).GetMethod("ProcessKeyMessage", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
        Application.DoEvents()
    End Sub

    ''' <summary>Drops a file on a list, as Explorer drops it.</summary>
    Public Shared Sub Drop(list As ListBox, file As String)
        Raise(list, "DragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, {file}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    Public Shared Sub Mouse(target As Control, eventName As String, button As MouseButtons, x As Integer, y As Integer)
        Raise(target, eventName, New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    ''' <summary>
    ''' Runs action and answers each modal dialog it opens, in order: a DialogResult presses the
    ''' button with that result; a String is typed into the dialog's text field and accepted.
    ''' Returns what each dialog said: a message box's text, an input box's prompt, or the file
    ''' name that a file dialog suggested.
    ''' </summary>
    Public Shared Function Answer(action As Action, ParamArray replies() As Object) As List(Of String)
        Dim pending As New Queue(Of Object)(replies)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim unexpected As Boolean = False
        Using timer As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Not open.Modal OrElse handled.Contains(open) OrElse Not open.Visible Then Continue For
                        handled.Add(open)
                        Reply(open, If(pending.Count = 0, DialogResult.Cancel, pending.Dequeue()), seen)
                        If pending.Count = 0 AndAlso seen.Count > replies.Length Then unexpected = True
                        Exit For
                    Next
                End Sub
            timer.Start()
            action()
            Application.DoEvents()
        End Using
        If unexpected Then Throw New InvalidOperationException("Unexpected dialog(s), cancelled: " & String.Join(" / ", seen))
        If pending.Count > 0 Then Throw New InvalidOperationException(pending.Count & " dialog(s) never opened; seen: " & String.Join(" / ", seen))
        Return seen
    End Function

    Private Shared Sub Reply(dialog As Form, reply As Object, seen As List(Of String))
        Dim message As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim fields As List(Of Control) = AllControls(dialog).Where(Function(c) TypeOf c Is TextBox OrElse (TypeOf c Is ComboBox AndAlso DirectCast(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList)).ToList()
        If message IsNot Nothing Then
            seen.Add(CStr(message.GetValue(dialog)))
        ElseIf fields.Count > 0 Then
            seen.Add(If(TypeOf fields(0) Is TextBox, String.Join(" ", AllControls(dialog).OfType(Of Label)().Select(Function(l) l.Text)), fields(0).Text))
        Else
            seen.Add(dialog.Text)
        End If
        If TypeOf reply Is String Then
            fields(0).Text = CStr(reply)
            reply = DialogResult.OK
        End If
        Dim buttons As List(Of Button) = AllControls(dialog).OfType(Of Button)().ToList()
        Dim press As Button = buttons.FirstOrDefault(Function(b) b.DialogResult = CType(reply, DialogResult))
        If press Is Nothing AndAlso CType(reply, DialogResult) = DialogResult.OK Then press = TryCast(dialog.AcceptButton, Button)
        If press Is Nothing Then
            dialog.DialogResult = CType(reply, DialogResult)
        Else
            ' Pressed after this tick, so the timer can answer a dialog that the press opens.
            dialog.BeginInvoke(New Action(AddressOf press.PerformClick))
        End If
    End Sub

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>
    ''' Writes a logger file in Shift_JIS: the 13 header rows, a blank row and the column row, then
    ''' one row a reading from start, interval minutes apart. Corrected files repeat the header in
    ''' column 9 for the barometric logger and add the reference pressure and level columns.
    ''' </summary>
    Public Shared Function WriteLogger(name As String, serial As String, site As String, start As Date,
                                       pressures As Double(), Optional temperatures As Double() = Nothing,
                                       Optional interval As Integer = 1, Optional airPressures As Double() = Nothing,
                                       Optional model As String = "WL-100") As String
        Dim stopTime As Date = start.AddMinutes(interval * (pressures.Length - 1))
        Dim header As String(,) = {{"型番", model}, {"製番", serial}, {"地点1", site}, {"地点2", "-"},
            {"大気圧補正", "なし"}, {"測定インターバル", interval & "min"}, {"圧力下限", "0kPa"},
            {"圧力上限", "200kPa"}, {"水圧スケール", "10m"}, {"測定開始日時", start.ToString("yyyy/MM/dd HH:mm:ss")},
            {"測定停止日時", stopTime.ToString("yyyy/MM/dd HH:mm:ss")}, {"測定データ数", CStr(pressures.Length)}, {"停止の種類", "手動"}}
        Dim text As New StringBuilder
        For row As Integer = 0 To 12
            text.Append(header(row, 0) & "," & header(row, 1))
            If airPressures IsNot Nothing Then text.Append(",,,,,,," & header(row, 0) & "," & If(row = 1, "AIR1", header(row, 1)))
            text.AppendLine()
        Next
        text.AppendLine(",")
        text.AppendLine("番号,日付,時間,温度,圧力" & If(airPressures Is Nothing, "", ",基準大気圧,補正後水位"))
        For i As Integer = 0 To pressures.Length - 1
            Dim t As Date = start.AddMinutes(interval * i)
            text.Append($"{i + 1},{t:yyyy/MM/dd},{t:HH:mm:ss},{If(temperatures Is Nothing, 20.0, temperatures(i))},{pressures(i)}")
            If airPressures IsNot Nothing Then text.Append($",{airPressures(i)},=(E{i + 16}-F{i + 16})*0.10197")
            text.AppendLine()
        Next
        Dim file As String = Path.Combine(Folder, name)
        IO.File.WriteAllText(file, text.ToString(), Encoding.GetEncoding(932))
        Return file
    End Function

    ''' <summary>Closes the program as a user does, answering 終了しますか？ with Yes.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then Answer(Sub() Form.Close(), DialogResult.Yes)
        Form.Dispose()
    End Sub
End Class
