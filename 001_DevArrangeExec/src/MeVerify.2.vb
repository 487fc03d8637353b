' Defines record layouts for department, ridge (系統) and room master data, checks the verification
' entry fields, and handles the picture's context menu. CheckInputData tests the inspector, the
' device and the verification division in that order, and stops at the first empty one: it shows
' an error, moves focus to that control and returns False. The context menu either opens the
' enlarged view or clears the verification picture, empties its Tag and moves the arrow marker
' back to the picture's top-left corner.
Partial Public Class MeVerify
    Inherits System.Windows.Forms.Form

    ''' <summary>部課マスタ構造体</summary>
    Private Structure DepartMaster_Type
        Dim DepartCode As String            '部課コード
        Dim DepartName As String            '部課名
        Dim ShortName1 As String            '略称１
        Dim ImageFullPath As String         '画像ファイルパス【フル】
        Dim ImagePath As String             '画像ファイルパス
        Dim ImageFile As String             '画像ファイル（背景画像）
        Dim RidgeCode As String             '系統コード
        Dim Yobi4 As String                 '予備４
        Dim Yobi5 As String                 '予備５
        Dim BaseImageFile As String         'ベース画像ファイル
    End Structure

    ''' <summary>系統マスタ構造体</summary>
    Private Structure RidgeMaster_Type
        Dim RidgeCode As String             '系統コード
        Dim RidgeName As String             '系統名称
        Dim ShortName1 As String            '略称１
    End Structure

    ''' <summary>室マスタ構造体</summary>
    Private Structure RoomMaster_Type
        Dim DepartCode As String            '部課コード
        Dim RoomCode As String              '室コード
        Dim RoomName As String              '室名
    End Structure


    '******************************************************************************
    '機能：インプットデータのチェック
    '引数：なし
    '戻値：エラーの有無
    '備考：
    '******************************************************************************
    Private Function CheckInputData() As Boolean

        Dim RetValue As Boolean = True
        Dim C_WngTitle As String = "入力データ確認"

        '未入力エラーチェック
        If TxtUser.Text.Trim = "" Then
            MessageBox.Show("点検者を入力してください", C_WngTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            TxtUser.Focus()
            Return False
        End If
        ' The device passes only when the typed code and LblDevice are both non-empty, so a typed
        ' code with a blank label still fails; the label is compared without trimming, unlike the
        ' text boxes.
        If TxtDevice.Text.Trim = "" OrElse LblDevice.Text = "" Then
            MessageBox.Show("機器コードを入力してください", C_WngTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            TxtDevice.Focus()
            Return False
        End If

        ' The division is checked through the combo's displayed text, so any non-blank text
        ' passes, whether or not it is one of the listed items.
        If CmbVerifyDiv.Text.Trim = "" Then
            MessageBox.Show("点検区分を選択してください", C_WngTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            CmbVerifyDiv.Focus()
            Return False
        End If

        Return RetValue

    End Function


    '******************************************************************************
    '機能：画像データの保存
    '引数：なし
    '戻値：なし
    '備考：
    '******************************************************************************
    Private Function SaveInputData() As Boolean
        Return True
    End Function


    '****************************************
    '機能：コントロールメニュークリック時
    '引数：(I)sender: コンテキストメニュー
    '　　：(I)e：クリックされたメニューの情報
    '戻値：なし
    '備考：
    '****************************************
    Private Sub ContextMenuStrip1_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        Dim C_ClickMnuName As String = e.ClickedItem.Text

        ' Dispatch matches the clicked item's caption exactly and has no Case Else, so a renamed
        ' menu caption is silently ignored.
        Select Case C_ClickMnuName
            Case "拡大表示"
                ImageView()

            Case "画像クリア"
                PicVerifyImage.Image = Nothing
                PicVerifyImage.Tag = ""
                ' Puts the arrow back at the picture's own location, which matches the cleared,
                ' empty image.
                PicArrow.Location = PicVerifyImage.Location
        End Select

    End Sub
End Class
