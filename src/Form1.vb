' Converts a chosen Access .mdb file in place. Each record of Ｔ＿図書 whose 媒体種別 text contains a
' colon has that text split into a code and a name, which are written back to 媒体種別CD and 媒体種別. The
' user first picks the file with Button1, and the path shown in lbl_Path becomes the Data Source
' for every connection the form opens. but_Go_Click calls syCount first to store the record total
' in Count, which sizes the progress bar, then reads every row and calls SplitBaitai for each
' matching one. Each update opens its own connection while the reading connection stays open, and
' failures are reported in a message box.
Imports System.Data.OleDb


Public Class Form1

	Public Sub New()
		MyBase.New()

		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()

		'InitializeComponent() 呼び出しの後で初期化を追加してください。
	End Sub

	' 外部変数定義
	Private Count As Int32								' レコードカウント
	''' <summary>
	''' Kept as a field, so the same dialog object is reused on every click of Button1.
	''' </summary>
	Dim dlgOpen As New OpenFileDialog()					' ダイアログ


	'=================================================================
	' プロシージャ　：メインプロシージャ
	'=================================================================
	<STAThread()> _
	Public Shared Sub Main()
		System.Windows.Forms.Application.Run(New Form1)
	End Sub
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	'
	' プロシージャ　：処理実行イベント
	'
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	Private Sub but_Go_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles but_Go.Click
		Dim cnAccdb As New OleDbConnection()						' データベース用コネクション
		Dim drAccdb As OleDbDataReader								' データベース用DataReader
		Dim cmAccdb As New OleDbCommand()							' データベース用コマンド
		Dim str As String											' SQLステートメント

		' A failed count has already shown its error, so nothing is read or updated.
		If syCount() = False Then Exit Sub

		ProgressBar1.Minimum = 0
		ProgressBar1.Value = 0
		ProgressBar1.Maximum = Count

		' IIF with ISNULL turns a null 媒体種別 into an empty string, so the String conversion and
		' HasString below always receive text.
		str = "SELECT 登録番号,IIF(ISNULL(媒体種別),'',媒体種別) AS 媒体種別1 "
		str = str & "FROM Ｔ＿図書"

		Try
			Dim Constr As String
			Constr = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & lbl_Path.Text

			' データベース・コマンド
			cnAccdb.ConnectionString = Constr
			cmAccdb.Connection = cnAccdb
			cmAccdb.CommandText = str

			' データベース・データ読込
			cnAccdb.Open()
			drAccdb = cmAccdb.ExecuteReader()

			Me.Cursor = Cursors.WaitCursor
			Do While drAccdb.Read()
				' Rows without a colon are left unchanged, and only the progress bar advances for
				' them.
				If HasString(CType(drAccdb!媒体種別1, String), ":") = True Then
					' A failed update ends the run at once: later rows are not processed and no
					' completion message appears.
					If SplitBaitai(CType(drAccdb!登録番号, String), CType(drAccdb!媒体種別1, String)) = False Then Exit Sub
				End If

				ProgressBar1.Value += 1
			Loop

			' 終了メッセージ表示する
			MessageBox.Show("処理は正常に終了しました。", "終了確認", MessageBoxButtons.OK)
		Catch ex As Exception
			MessageBox.Show(ex.ToString, "エラー", MessageBoxButtons.OK)
			If drAccdb IsNot Nothing Then
				drAccdb.Close()
			End If
			cnAccdb.Close()
		Finally
			Me.Cursor = Cursors.Default
			' データベース切断
			If drAccdb IsNot Nothing Then
				drAccdb.Close()
			End If
			If cnAccdb IsNot Nothing Then
				cnAccdb.Close()
			End If
		End Try
	End Sub
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	'
	' プロシージャ　：媒体種別分割
	'
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	Private Function SplitBaitai(ByVal IN_登録番号 As String, ByVal IN_媒体種別 As String) As Boolean
		Dim cnAccdb As New OleDbConnection()						' データベース用コネクション
		Dim cmAccdb As New OleDbCommand()							' データベース用コマンド
		Dim Constr As String										' 接続文字列
		Dim baitai_string() As String								' 媒体種別分割配列
		Dim str As String											' SQLステートメント

		' 配列分割
		baitai_string = Split(IN_媒体種別, ":")

		' OleDb binds ? placeholders by position, not by name, so the three parameters below must
		' be added in exactly this order.
		str = "UPDATE Ｔ＿図書 SET Ｔ＿図書.媒体種別CD = ?, Ｔ＿図書.媒体種別 = ? "
		str = str & "WHERE Ｔ＿図書.登録番号 = ?"

		Try
			Constr = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & lbl_Path.Text
			' データベース・コマンド
			cnAccdb.ConnectionString = Constr
			cmAccdb.Connection = cnAccdb
			cmAccdb.CommandText = str
			' The caller passes only text containing a colon, so index 1 exists. For "A:B" the
			' code gets "A" and the name gets "B", and any text after a second colon is not
			' written.
			cmAccdb.Parameters.AddWithValue("@媒体種別CD", baitai_string(0))
			cmAccdb.Parameters.AddWithValue("@媒体種別", baitai_string(1))
			cmAccdb.Parameters.AddWithValue("@登録番号", IN_登録番号)

			' データベース・データ読込
			cnAccdb.Open()
			cmAccdb.ExecuteNonQuery()
		Catch ex As Exception
			MessageBox.Show(ex.ToString, "エラー", MessageBoxButtons.OK)
			cnAccdb.Close()
			Return False
		Finally
			' データベース切断
			If cnAccdb IsNot Nothing Then
				cnAccdb.Close()
			End If
		End Try

		Return True
	End Function
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	'
	' プロシージャ　：文字列検索
	'
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	Private Function HasString(ByVal target As String, ByVal word As String) As Boolean
		' An empty search word counts as not found rather than matching everywhere.
		If word = "" Then Return False
		If target.IndexOf(word) >= 0 Then
			Return True
		Else
			Return False
		End If
	End Function
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	'
	' プロシージャ　：レコードカウント
	'
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	Private Function syCount() As Boolean
		Dim cnAccdb As New OleDbConnection()						' データベース用コネクション
		Dim drAccdb As OleDbDataReader								' データベース用DataReader
		Dim cmAccdb As New OleDbCommand()							' データベース用コマンド
		Dim str As String											' SQLステートメント

		str = "SELECT Count(Ｔ＿図書.登録番号) AS 登録番号のカウント "
		str = str & "FROM Ｔ＿図書;"

		Try
			Dim Constr As String
			Constr = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & lbl_Path.Text

			' データベース・コマンド
			cnAccdb.ConnectionString = Constr
			cmAccdb.Connection = cnAccdb
			cmAccdb.CommandText = str

			' データベース・データ読込
			cnAccdb.Open()
			drAccdb = cmAccdb.ExecuteReader()
			' With no rows the total is taken as 0.
			If Not drAccdb.HasRows Then
				Count = 0
			Else
				drAccdb.Read()
				' but_Go_Click uses Count as the progress bar maximum, so this must run before its
				' read loop.
				Count = CInt(drAccdb!登録番号のカウント)
			End If
		Catch ex As Exception
			MessageBox.Show(ex.ToString, "エラー", MessageBoxButtons.OK)
			cnAccdb.Close()
			Return False
		Finally
			' データベース切断
			If drAccdb IsNot Nothing Then
				drAccdb.Close()
			End If
			If cnAccdb IsNot Nothing Then
				cnAccdb.Close()
			End If
		End Try

		Return True
	End Function
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	'
	' プロシージャ　：ファイル選択イベント
	'
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		' 初期表示するフォルダを設定する
		dlgOpen.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory)
		' ダイアログボックスのタイトルを設定する
		dlgOpen.Title = "取り込むファイルを選択してください"
		' [ファイルの種類]に表示される選択肢を設定する
		dlgOpen.Filter = "MDB形式(*.mdb)|*.mdb"

		' Cancelling the dialog closes the form, which ends the application started by Main.
		If dlgOpen.ShowDialog() = DialogResult.Cancel Then
			Me.Close()
		Else
			lbl_Path.Text = dlgOpen.FileName
		End If
	End Sub
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	'
	' プロシージャ　：キャンセルボタンイベント
	'
	'＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
	Private Sub but_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Cancel.Click
		Me.Close()
	End Sub
End Class
