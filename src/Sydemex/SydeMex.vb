' Generates a batch of product keys through an external library, shows them in a list with the
' identity bytes returned alongside them, and writes both to a text file. On load the library is
' initialised and the count control is fixed to the value the library reports for 18 figures.
' Execute makes one start call with the requested count, then fetches one key per call until the
' library returns 1000, while fncCallback moves the progress bar and reports on the cancel button.
' The identity structure and the item array are shared between generation and saving.
' EnableDlgItem inverts each control's enabled state, so it is called in pairs around each long
' operation.
Imports System.IO
Imports System.Windows.Forms
Imports System.Diagnostics
Imports zalnelia3fx

Namespace SydeMex
Public Class SydeMex

    ''' <summary>
    ''' Filled by mfGetKeysEx; bytes 0 to 259 of its szID are shown after a run and exported by
    ''' SaveFile.
    ''' </summary>
    Dim m_lpIdentity As MF_IDENTITY_KV17 'プロダクトキー情報
    ''' <summary>
    ''' Sized from the requested count before any key is fetched, then added to the list in one
    ''' AddRange call.
    ''' </summary>
    Dim m_items() As ListViewItem '列挙,コピー用配列

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#Region "Redefination Functions"

    Private Sub SydeMex_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim initData As MF_INITIAL_DATA

        ' The library is initialised once per form load, before any other mf call made by this
        ' form.
        initData.nKeyVersion = 30
        initData.lpszTrunkDLL = vbNullChar

        mfInitialize(initData)
        TextBox1.Text = "<TODO>"

        ' ListViewの列を追加する
        lsvKey.View = View.Details
        lsvKey.Columns.Add("Product Key", 256, HorizontalAlignment.Left)

        ' 各コントロールに値をセットする
        rbtFigure18.Checked = True
        rbtFigure18.Focus()
        btnCancel.Enabled = False
        ' Called with -1 first, with its result discarded, before the three 18-figure queries
        ' below.
        mfGetCountNumber(-1)

        ' Increment, Minimum and Maximum all get the same value, so the control can hold only that
        ' one count.
        nmuGenCount.Increment = mfGetCountNumber(18)
        nmuGenCount.Minimum = mfGetCountNumber(18)
        nmuGenCount.Maximum = mfGetCountNumber(18)

        'SydeMex起動時に初期化する
        m_lpIdentity.Initialize()
    End Sub

    Private Sub btnExcute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcute.Click

        mfPeekMessage(Me.Handle)

        lsvKey.Items.Clear()

        pib1.BackColor = btnExcute.BackColor
        labID.Text = "ID:"
        lbaProcess.Text = "Processed time : 00:00:000"

        ' Paired with the EndUpdate near the end, which runs whether the start call succeeds or
        ' not.
        lsvKey.BeginUpdate()
        ' The form starts with its controls enabled, so this call disables them; the second call
        ' near the end turns them back on.
        EnableDlgItem()
        btnCancel.Enabled = True
        btnCancel.Focus()

        mfPeekMessage(Me.Handle)
        Me.Cursor = Cursors.WaitCursor

        Dim nMajor As Integer
        Dim nMinor As Integer
        Dim nAssembly As Integer
        Dim nRevision As Integer
        Dim nFigures As Integer = 18 'ワーク変数

        'パラメータを設定する
        Dim iKeyCount As Integer
        iKeyCount = CInt(nmuGenCount.Value)
        pgb1.Minimum = 0

        Dim i As Integer
        Dim iResultKey As Integer

        Dim dtNow As DateTime = Date.Now
        ' Elapsed time is the difference of two spans built from the clock's day, hour, minute,
        ' second and millisecond; hours are not shown in the result.
        Dim tsStart As TimeSpan = New TimeSpan(dtNow.Day, dtNow.Hour, dtNow.Minute, dtNow.Second, dtNow.Millisecond)

        Dim tsProcess As TimeSpan

        mfGetFileVersion("SydeMex.exe", nMajor, nMinor, nAssembly, nRevision)

        Dim sResult As String = "ID:"
        ' A 32-character buffer of null characters that mfGetKeysEx writes each key into.
        Dim sCreatedKey As String = New String(vbNullChar, 32)

        ' The seed is the constant XORed with all four version parts of SydeMex.exe, so a
        ' different file version gives a different seed. Mode 1 takes the requested count, and
        ' only a result of 0 leads on to reading keys.
        iResultKey = mfGetKeysEx(&H9E107CA3 Xor nMajor Xor nMinor Xor nAssembly Xor nRevision, 1, iKeyCount, m_lpIdentity, sCreatedKey, AddressOf fncCallback)

        btnCancel.Enabled = False

        If iResultKey = 0 Then
            pib1.BackColor = Color.Red
            Update()

            'ID表示
            For i = 0 To 259
                ' Each byte becomes two hex digits, comma separated; bytes 0x0A and 0xFF give
                ' "ID:0A,FF", with no comma after byte 259.
                sResult = sResult & String.Format("{0:X2}", m_lpIdentity.szID(i))
                If i <> 259 Then
                    sResult = sResult & ","
                End If
            Next

            labID.Text = sResult

            ' Gives iKeyCount slots indexed from 0, each labelled with its own index as text.
            ReDim m_items(iKeyCount - 1)
            For i = 0 To iKeyCount - 1
                m_items(i) = New ListViewItem(CStr(i))

            Next
            pib1.BackColor = btnExcute.BackColor
            pib1.Refresh()

            i = 0
            While True
                Dim iResult As Integer
                ' Mode 2 with zero seed and count fetches the next key into the buffer. The key
                ' from the call that returns 1000 is still added to the current item before the
                ' loop ends.
                iResult = mfGetKeysEx(0, 2, 0, m_lpIdentity, sCreatedKey, AddressOf fncCallback)
                ' Remove(18) keeps the first 18 characters of the 32-character buffer.
                m_items(i).SubItems.Add(sCreatedKey.Remove(nFigures))
                If iResult = 1000 Then
                    pib1.BackColor = Color.Red
                    pib1.Refresh()

                    'ボタンがクリックされたら処理を抜ける
                    mfPeekMessage(Me.Handle)
                    Exit While
                Else
                    i = i + 1
                    ' Every 10000 keys the indicator alternates. At 10000, 10000/10000 = 1 is odd,
                    ' giving the button colour; at 20000 it gives red.
                    If i Mod 10000 = 0 Then
                        If i / 10000 Mod 2 = 0 Then
                            pib1.BackColor = Color.Red
                        Else
                            pib1.BackColor = btnExcute.BackColor
                        End If
                        pib1.Refresh()

                        mfPeekMessage(Me.Handle)
                    End If
                End If
            End While
            ' Added while BeginUpdate still holds, so the list repaints once at EndUpdate.
            lsvKey.Items.AddRange(m_items)
            pib1.BackColor = Color.Yellow

        End If

        'プロセス時間を表示
        dtNow = Date.Now
        tsProcess = New TimeSpan(dtNow.Day, dtNow.Hour, dtNow.Minute, dtNow.Second, dtNow.Millisecond)

        tsProcess = tsProcess.Subtract(tsStart)

        ' A 56.2 second run shows "Processed time : 00:56:200"; the colon in "0#:" is copied as
        ' literal text.
        lbaProcess.Text = "Processed time : " & tsProcess.Minutes.ToString("0#:") & tsProcess.Seconds.ToString("0#:") & tsProcess.Milliseconds.ToString("00#")

        ' Save As needs a listed run; a run that returns non-zero leaves the list empty.
        MenuItem2.Enabled = (iResultKey = 0)
        lsvKey.EndUpdate()

        EnableDlgItem()
        btnExcute.Focus()

        pgb1.Value = 0
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

        SaveFileDialog1.Filter = "SydeMex files (*.txt)|*.txt|All files (*.*)|*.*"
        ' The dialog suggests this name each time, and OverwritePrompt asks before an existing
        ' file is replaced.
        SaveFileDialog1.FileName = "LisenceList.txt"
        SaveFileDialog1.DefaultExt = ".txt"

        SaveFileDialog1.OverwritePrompt = True
        If SaveFileDialog1.ShowDialog = DialogResult.OK Then
            SaveFile()
        End If

    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Try
            ' Any exception raised while showing the dialog is reported in a message box rather
            ' than passed on.
            Dim frmVersion As New Version
            frmVersion.ShowDialog() ' show as dialog window
        Catch ex As Exception
            MessageBox.Show( _
                String.Format("The process failed: {0}.", ex.ToString()), _
                "SydeMex", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Error)

        End Try
    End Sub

#End Region

#Region "Definations and Constants"

    ''' <summary>
    ''' Each call inverts every listed control, so an unpaired call leaves the form in the opposite
    ''' state. Refresh repaints at once.
    ''' </summary>
    Private Sub EnableDlgItem()

        'ダイアログコントロールを無効化／有効化する

        MenuItem1.Enabled = Not MenuItem1.Enabled
        MenuItem3.Enabled = Not MenuItem3.Enabled

        TextBox1.Enabled = Not TextBox1.Enabled
        grbTool.Enabled = Not grbTool.Enabled
        rbtFigure18.Enabled = Not rbtFigure18.Enabled

        btnExcute.Enabled = Not btnExcute.Enabled
        lsvKey.Enabled = Not lsvKey.Enabled
        lbaGenNo.Enabled = Not lbaGenNo.Enabled
        labID.Enabled = Not labID.Enabled
        labComment.Enabled = Not labComment.Enabled
        lbaProcess.Enabled = Not lbaProcess.Enabled

        Refresh()
    End Sub

    '名前を付けてファイル保存
    Private Sub SaveFile()

        mfPeekMessage(Me.Handle)

        Dim i As Integer

        EnableDlgItem()

        lsvKey.BeginUpdate()

        Me.Cursor = Cursors.WaitCursor

        Dim sw As StreamWriter = Nothing
        Dim stdate As String = Format(Now, "DATE: yyyy/MM/dd HH:mm")

        Try
            ' False makes the writer overwrite the file rather than append to it.
            sw = My.Computer.FileSystem.OpenTextFileWriter(SaveFileDialog1.FileName, False)

            sw.WriteLine("SydeMex Ver3.0  (C)2003-2010. Example Soft & J Sample. All rights reserved." + ControlChars.Cr + ControlChars.Lf)

            sw.WriteLine(stdate)
            sw.WriteLine("KEY VERSION: 3.0")

            ' The identity block depends on which tool button is checked; with none of the three
            ' checked, only the common header and the keys are written.
            If rbtTool1.Checked Then
                sw.WriteLine("TOOL: VC++")
                sw.WriteLine("COMMENT: " + TextBox1.Text.Trim() + ControlChars.Cr + ControlChars.Lf)

                sw.WriteLine("// Application Identity")

                sw.Write("const unsigned char szID[260] = { ")
                Dim myChar As String = ""
                For i = 0 To 259
                    myChar = "0x" & String.Format("{0:X2}", m_lpIdentity.szID(i))

                    If i <> 259 Then
                        myChar = myChar & ","
                    End If
                    sw.Write(myChar)
                    ' A break follows every 20th byte except the last, so the 260 bytes fill 13
                    ' lines of 20.
                    If i <> 259 And (i + 1) Mod 20 = 0 Then
                        sw.Write(ControlChars.Cr + ControlChars.Lf + ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + "  ")
                    End If
                Next

                sw.WriteLine(ControlChars.Cr + ControlChars.Lf + ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + "};")

            ElseIf rbtTool2.Checked Then
                sw.WriteLine("TOOL: VB.NET")
                sw.WriteLine("COMMENT: " + TextBox1.Text.Trim() + ControlChars.Cr + ControlChars.Lf)

                sw.WriteLine("'Applicaion Identity")
                sw.Write("Dim ID() As Byte = { ")
                Dim myChar As String = ""
                For i = 0 To 259
                    myChar = "&H" & String.Format("{0:X2}", m_lpIdentity.szID(i))

                    If i <> 259 Then
                        myChar = myChar & ","
                    End If
                    sw.Write(myChar)
                    If i <> 259 And (i + 1) Mod 20 = 0 Then
                        ' The " _" ending keeps the exported VB.NET array initialiser one
                        ' statement across its lines.
                        sw.Write(" _" + ControlChars.Cr + ControlChars.Lf + ControlChars.Tab + ControlChars.Tab + "     ")
                    End If
                Next

                sw.WriteLine(" _" + ControlChars.Cr + ControlChars.Lf + ControlChars.Tab + ControlChars.Tab + "    }")

            ElseIf rbtTool3.Checked Then
                sw.WriteLine("TOOL: VB6.0")
                sw.WriteLine("COMMENT: " + TextBox1.Text.Trim() + ControlChars.Cr + ControlChars.Lf)

                sw.WriteLine("'Application Identity")
                sw.WriteLine("Dim ID(259) As Byte")

                ' Overwritten on the first pass of the loop, so this starting text is never
                ' written.
                Dim myChar As String = "Dim ID(259) As Byte"

                For i = 0 To 259
                    myChar = "ID(" & CStr(i) & ") = &H" & String.Format("{0:X2}", m_lpIdentity.szID(i))
                    ' The 20th statement on a line gets no ": " separator, because a line break
                    ' follows it instead.
                    If (i + 1) Mod 20 <> 0 Then
                        myChar = myChar & ": "
                    End If
                    sw.Write(myChar)
                    If (i + 1) Mod 20 = 0 Then
                        sw.Write(ControlChars.Cr + ControlChars.Lf)
                    End If
                Next
            End If

            sw.WriteLine(ControlChars.Cr + ControlChars.Lf + "Product Key")
            Dim fr As FileRecord
            Dim lvi As New System.Windows.Forms.ListViewItem

            Dim cRecords As Integer
            ' The last index, not the count. An empty list gives -1 and the loop body never runs.
            cRecords = lsvKey.Items.Count - 1

            pgb1.Maximum = cRecords

            For i = 0 To cRecords
                lvi = lsvKey.Items(i)
                fr.strNumber = lvi.Text
                ' SubItems(1) is the key column added during generation; SubItems(0) holds the
                ' item's own text.
                fr.strKey = lvi.SubItems(1).Text
                sw.Write(fr.strNumber + ControlChars.Tab + _
                         ControlChars.Tab)
                sw.Write(fr.strKey + ControlChars.Cr + ControlChars.Lf)
                ' The bar moves at records 0, 1000, 2000 and so on, rather than on every row.
                If i Mod 1000 = 0 Then
                    pgb1.Value = i
                End If
            Next i
        Catch ex As Exception
            MessageBox.Show( _
                String.Format("The process failed: {0}.", ex.ToString()), _
                "SydeMex", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Error)
        Finally
            ' The writer is closed on both paths, and the UI restore below also runs after a
            ' reported error.
            If sw IsNot Nothing Then sw.Close()
        End Try

        pgb1.Value = 0
        ' Lime marks the end of a save, whether or not an error was shown.
        pib1.BackColor = Color.Lime

        pib1.Refresh()

        lsvKey.EndUpdate()
        EnableDlgItem()

        mfPeekMessage(Me.Handle)

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' A negative value sets the bar's range to its magnitude, so -5000 gives Maximum 5000. Any
    ''' other value sets the position. The return value, from mfCaptureButton on the cancel button,
    ''' goes back to mfGetKeysEx.
    ''' </summary>
    Private Function fncCallback(ByVal nProgressBar As Integer, ByVal lpParams As IntPtr) As Integer
        If nProgressBar < 0 Then
            pgb1.Maximum = nProgressBar * (-1)
        Else
            pgb1.Value = nProgressBar
        End If

        'ボタンがおされたかどうか？
        Return mfCaptureButton(Me.Handle, btnCancel.Handle)
    End Function

    ''' <summary>
    ''' Holds one row's index text and key while it is written to the file.
    ''' </summary>
    Structure FileRecord
        Dim strNumber As String   '数字の部分
        Dim strKey As String  '文字の部分
    End Structure

#End Region

End Class
End Namespace
