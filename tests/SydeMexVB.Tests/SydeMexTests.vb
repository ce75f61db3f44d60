''' <summary>
''' These xUnit tests drive the SydeMex main window as a user would, pressing its buttons and menu
''' items, then check the listed keys, the saved file and the version dialog. Started opens the
''' window, Keys reads the key column, and OnDialog handles dialogs. A menu click that opens a modal
''' dialog blocks until that dialog closes, so OnDialog must hook Application.Idle before the click
''' and then act from inside the dialog's own message loop. One test changes the native library's
''' global state through mfInitialize and puts it back in a Finally block, so the tests that follow
''' still get keys.
''' </summary>
Public Class SydeMexTests

    ''' <summary>
    ''' The window as the program starts it: created and shown, so that its Load runs.
    ''' </summary>
    Private Shared Function Started() As Global.SydeMex.SydeMex
        Dim form As New Global.SydeMex.SydeMex()
        ' Showing the form is what raises its Load event, which a form that is only constructed
        ' never gets.
        form.Show()
        ' DoEvents lets the queued window messages run before the test starts pressing controls.
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Runs action on the next modal dialog that opens, from the dialog's own message loop.
    ''' </summary>
    Private Shared Sub OnDialog(ByVal main As Form, ByVal action As Action(Of Form))
        ' The handler is declared first, as Nothing, so the lambda can name itself when it removes
        ' itself from Idle.
        Dim idle As EventHandler = Nothing
        idle = Sub(sender, e)
                   ' The dialog is taken to be the first visible open form other than the main
                   ' window.
                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot main AndAlso f.Visible)
                   If dialog IsNot Nothing Then
                       ' The handler is removed before the action runs, so further Idle events
                       ' that fire while the action works do not run it a second time.
                       RemoveHandler Application.Idle, idle
                       action(dialog)
                   End If
               End Sub
        AddHandler Application.Idle, idle
    End Sub

    Private Shared Function Keys(ByVal form As Global.SydeMex.SydeMex) As String()
        ' SubItems(1) is the second column, the key itself; the item's own Text holds the row
        ' index.
        Return form.lsvKey.Items.Cast(Of ListViewItem)().Select(Function(item) item.SubItems(1).Text).ToArray()
    End Function

    <Fact>
    Public Sub ExecuteListsTheLibrarysCountOfKeysWithTheirId()
        Using form As Global.SydeMex.SydeMex = Started()
            Dim count As Integer = CInt(form.nmuGenCount.Value)
            Assert.True(count > 0)
            ' The minimum equals the maximum, so the count is fixed and cannot be changed.
            Assert.Equal(form.nmuGenCount.Minimum, form.nmuGenCount.Maximum)
            Assert.Equal(form.nmuGenCount.Maximum, form.nmuGenCount.Value)
            Assert.False(form.MenuItem2.Enabled)

            form.btnExcute.PerformClick()

            ' The pattern matches 260 two-digit hex bytes: 259 values each followed by a comma,
            ' then one last value.
            Assert.Matches("^ID:([0-9A-F]{2},){259}[0-9A-F]{2}$", form.labID.Text)
            Assert.Matches("^Processed time : \d{2}:\d{2}:\d{3}$", form.lbaProcess.Text)
            Assert.True(form.MenuItem2.Enabled)
            Dim first As String() = Keys(form)
            Assert.Equal(count, first.Length)
            For i As Integer = 0 To count - 1
                Assert.Equal(CStr(i), form.lsvKey.Items(i).Text)
                Assert.Matches("^\d{18}$", first(i))
            Next
            ' Every key in the run must be distinct.
            Assert.Equal(count, first.Distinct().Count())

            form.btnExcute.PerformClick()
            ' A second run must not give the same list as the first.
            Assert.NotEqual(first, Keys(form))

            ' A run that the library refuses lists nothing, so Save As goes off.
            Dim refused As New zalnelia3fx.MF_INITIAL_DATA
            Try
                ' A default structure has nKeyVersion 0 and a Nothing path.
                zalnelia3fx.mfInitialize(refused)
                form.btnExcute.PerformClick()
                Assert.Equal(0, form.lsvKey.Items.Count)
                Assert.False(form.MenuItem2.Enabled)
            Finally
                ' The Finally block runs even when an assertion fails, so the library's state is
                ' restored for later tests.
                refused.nKeyVersion = 30
                zalnelia3fx.mfInitialize(refused)
            End Try
        End Using
    End Sub

    <Theory>
    <InlineData("rbtTool1", "TOOL: VC++", "const unsigned char szID[260] = { ", "0x")>
    <InlineData("rbtTool2", "TOOL: VB.NET", "Dim ID() As Byte = { ", "&H")>
    <InlineData("rbtTool3", "TOOL: VB6.0", "Dim ID(259) As Byte", "ID\(\d+\) = &H")>
    Public Sub SaveAsWritesTheListInTheChosenToolsSyntax(ByVal tool As String, ByVal toolLine As String, ByVal declaration As String, ByVal bytePrefix As String)
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "sydemex-" & Guid.NewGuid().ToString("N") & ".txt")
        Using form As Global.SydeMex.SydeMex = Started()
            form.TextBox1.Text = "  first list  "
            CType(form.grbTool.Controls(tool), RadioButton).Checked = True
            form.btnExcute.PerformClick()
            OnDialog(form, Sub(dialog)
                               ' The file name box is found as the combo box whose text equals the
                               ' FileName preset on SaveFileDialog1.
                               dialog.Controls.OfType(Of ComboBox)().Single(Function(box) box.Text = form.SaveFileDialog1.FileName).Text = path
                               dialog.Controls.OfType(Of Button)().Single(Function(button) button.Text = "Save").PerformClick()
                           End Sub)
            form.MenuItem2.PerformClick()

            Dim text As String = File.ReadAllText(path)
            Assert.StartsWith("SydeMex Ver3.0  (C)2003-2010. Example Soft & J Sample. All rights reserved.", text)
            Assert.Matches("DATE: \d{4}/\d{2}/\d{2} \d{2}:\d{2}", text)
            Assert.Contains("KEY VERSION: 3.0", text)
            Assert.Contains(toolLine, text)
            Assert.Contains("COMMENT: first list" & vbCrLf, text)
            Assert.Contains(declaration, text)
            ' Each of the 260 bytes must appear exactly once with the chosen tool's prefix; for
            ' VB6.0 that prefix includes the indexed "ID(n) = " assignment.
            Assert.Equal(260, Regex.Matches(text, bytePrefix & "[0-9A-F]{2}").Count)
            Dim keys As String() = SydeMexTests.Keys(form)
            For i As Integer = 0 To keys.Length - 1
                ' Each key line is the row index, two tabs, the key and then CRLF.
                Assert.Contains(i & vbTab & vbTab & keys(i) & vbCrLf, text)
            Next
        End Using
        File.Delete(path)
    End Sub

    <Fact>
    Public Sub HelpVersionOpensTheDialogAndOkClosesIt()
        Using form As Global.SydeMex.SydeMex = Started()
            ' These variables capture the dialog's state from inside the callback so it can be
            ' checked after the dialog has closed.
            Dim shown As Global.SydeMex.Version = Nothing
            Dim product As String = Nothing
            Dim copyright As String = Nothing
            OnDialog(form, Sub(dialog)
                               shown = CType(dialog, Global.SydeMex.Version)
                               product = shown.labProduct.Text
                               copyright = shown.labCopyright.Text
                               shown.btnOK.PerformClick()
                           End Sub)
            ' The click returns only after the callback has pressed OK and the modal dialog has
            ' closed.
            form.MenuItem4.PerformClick()

            Assert.NotNull(shown)
            Assert.Equal("SydeMex Ver3.0", product)
            Assert.Equal("(C)2003-2010. Example Soft & J Sample. All rights reserved.", copyright)
            Assert.Equal(DialogResult.OK, shown.DialogResult)
            Assert.False(shown.Visible)
        End Using
    End Sub

End Class
