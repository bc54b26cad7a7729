' Form1's jobs, each run as the program runs them: Form1.Main on a thread of its own, on a display
' (xvfb-run). A timer of that thread runs the test's script on the window that Main opened; another
' answers the file dialog and the message boxes that the script's clicks open, as a user would.
Public Class Form1Tests
	Private ReadOnly Captions As New List(Of String)	' captions of the message boxes answered

	' Runs Form1.Main until its window closes; the file dialog is answered with fileName, or
	' cancelled when it is Nothing.
	Private Sub RunMain(script As Action(Of Form), Optional fileName As String = Nothing)
		Dim failure As Exception = Nothing
		Dim thread As New Threading.Thread(
			Sub()
				Dim start As New Timer With {.Interval = 100}, answer As New Timer With {.Interval = 100}
				AddHandler start.Tick,
					Sub()
						start.Stop()
						Dim form = Top()
						Try
							script(form)
						Catch ex As Exception
							failure = ex
							form.Close()
						End Try
					End Sub
				AddHandler answer.Tick,
					Sub()
						Dim top = Form1Tests.Top()
						Select Case TypeName(top)
							Case "MessageBoxForm"
								Captions.Add(top.Text)
								top.DialogResult = DialogResult.OK
							Case "DialogForm"
								If fileName Is Nothing Then
									top.CancelButton.PerformClick()
								Else
									top.Controls.OfType(Of ComboBox)().First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
									top.AcceptButton.PerformClick()
								End If
						End Select
					End Sub
				start.Start()
				answer.Start()
				Try
					Form1.Main()
				Catch ex As Exception
					failure = ex
				End Try
				answer.Stop()
			End Sub)
		thread.IsBackground = True
		thread.SetApartmentState(Threading.ApartmentState.STA)
		thread.Start()
		Dim closed = thread.Join(30000)
		If failure IsNot Nothing Then Throw New Exception("Form1 failed", failure)
		Assert.True(closed, "the window did not close")
	End Sub

	' The form on top of this thread's forms; a failed test may leave its own window open.
	Private Shared Function Top() As Form
		Return Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(form) Not form.InvokeRequired)
	End Function

	' Runs SQL on the SQLite file that stands for the .mdb; returns the first column of its rows.
	Private Shared Function Query(mdb As String, sql As String) As List(Of String)
		Dim rows As New List(Of String)
		Using connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & mdb)
			connection.Open()
			Using reader = New Mono.Data.Sqlite.SqliteCommand(sql, connection).ExecuteReader()
				While reader.Read()
					rows.Add(reader.GetString(0))
				End While
			End Using
		End Using
		Return rows
	End Function

	Private Shared Sub Click(form As Form, button As String)
		CType(form.Controls(button), Button).PerformClick()
	End Sub

	<Fact>
	Public Sub StartOpensTheWindowWithItsIcon()
		RunMain(Sub(form)
					Assert.IsType(Of Form1)(form)
					Assert.Equal("媒体種別変換", form.Text)
					Assert.Equal(16, form.Icon.Width)
					form.Close()
				End Sub)
	End Sub

	<Fact>
	Public Sub BrowseShowsTheChosenPath()
		Dim mdb = IO.Path.ChangeExtension(IO.Path.GetTempFileName(), ".mdb")
		IO.File.WriteAllText(mdb, "")
		RunMain(Sub(form)
					Click(form, "Button1")
					Assert.Equal(mdb, form.Controls("lbl_Path").Text)
					form.Close()
				End Sub, mdb)
	End Sub

	<Fact>
	Public Sub BrowseCancelledClosesTheWindow()
		RunMain(Sub(form) Click(form, "Button1"))
	End Sub

	<Fact>
	Public Sub CloseClosesTheWindow()
		RunMain(Sub(form) Click(form, "but_Cancel"))
	End Sub

	<Fact>
	Public Sub GoSplitsEachMediaTypeWithAColon()
		Dim mdb = IO.Path.ChangeExtension(IO.Path.GetTempFileName(), ".mdb")
		Query(mdb, "CREATE TABLE Ｔ＿図書 (登録番号 TEXT, 媒体種別CD TEXT, 媒体種別 TEXT);" &
			"INSERT INTO Ｔ＿図書 (登録番号, 媒体種別) VALUES ('1', '01:図書'), ('2', 'CD'), ('3', NULL), ('4', 'A:B:C')")
		RunMain(Sub(form)
					form.Controls("lbl_Path").Text = mdb
					Click(form, "but_Go")
					Click(form, "but_Go")
					Assert.Equal(4, CType(form.Controls("ProgressBar1"), ProgressBar).Value)
					form.Close()
				End Sub)
		Assert.Equal({"終了確認", "終了確認"}, Captions)
		Assert.Equal({"'01' '図書'", "NULL 'CD'", "NULL NULL", "'A' 'B'"},
			Query(mdb, "SELECT quote(媒体種別CD) || ' ' || quote(媒体種別) FROM Ｔ＿図書 ORDER BY 登録番号"))
	End Sub

	<Fact>
	Public Sub GoOnNoDatabaseShowsTheErrorAndGoesOn()
		RunMain(Sub(form)
					form.Controls("lbl_Path").Text = IO.Path.Combine(IO.Path.GetTempPath(), "none.mdb")
					Click(form, "but_Go")
					Assert.True(form.Visible)
					form.Close()
				End Sub)
		Assert.NotEmpty(Captions)
		Assert.All(Captions, Sub(caption) Assert.Equal("エラー", caption))
	End Sub
End Class
