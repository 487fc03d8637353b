' Builds a per-device-type table of main icons and their sub-icons from configuration rows named
' "DevIcon", and provides a helper that loads an image from a file path. TabControl_TitleSet first
' sorts the loaded rows into main rows (marker "1" or "2" in M90_yobi1) and sub rows (marker "3"),
' held in the wDeviceIcon and wDeviceIcon2 fields. It then fills DeviceIcon for each entry of
' Cmb_DeviceChange, so the combo box items must be loaded before it runs, because their count
' sizes the table.
Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports DevClassLib

Partial Public Class FacilityAssets
    Inherits System.Windows.Forms.Form

    Private Structure AssetName_Type        '装置パーツ
        Dim AssetNameCode As String         '名称
        Dim AssetName As String             '名称

        Dim UnitPrice As Integer            '単価
        Dim CategoryName As String          '区分（資産管理）（接続先及び接続ケーブルが移設した時）
    End Structure

    Private Structure TotalType_type        '数並びデータ
        Dim TotalTab As String              'タブ名称
        Dim TotalDataCnt As Short           '数データ件数
        Dim TotalData() As TotalData_type   '数並びデータ
    End Structure

    Private Structure TotalData_type        '数並びデータ
        Dim DeviceType As String            '区分
        Dim DeviceSubtype As String         '種類（機種）
        Dim DeviceName As String            '名称
        Dim TotalNumber As Decimal          '個数
        Dim TotalMoney As Decimal          '金額

        Dim DetailName() As String          '詳細名称
        Dim ModelName() As String           '型式
        Dim DetailNumber() As Decimal       '詳細個数
        Dim DetailMoney() As Decimal       '詳細金額
    End Structure

    Private Structure DeviceIcon_type
        Dim MainDeviceIcon() As MainDeviceIcon_type     'メイン装置アイコン
    End Structure

    Private Structure MainDeviceIcon_type
        Dim val As String                           '値
        Dim remarks As String                       '備考
        Dim kinds As String                         '種類（上位機種）
        Dim List As String                         'リスト
        ''' <summary>
        ''' TabControl_TitleSet fills this only for main rows marked "2"; all other slots keep their
        ''' default values.
        ''' </summary>
        Dim SubDeviceIcon() As SubDeviceIcon_type
    End Structure

    Private Structure SubDeviceIcon_type
        Dim val As String                           '値
        Dim remarks As String                       '備考
        Dim kinds As String                         '種類（装置名称）
    End Structure

    Private Sub TabControl_TitleSet()

        Dim Main_i As Integer
        Dim Sub_i As Integer
        Dim I91 As Integer
        Dim I92 As Integer
        Dim work As String
        Dim mainCnt As Integer
        Dim subCnt As Integer

        Dim Config_Class As New DevClassLib.ClassConfig
        mainCnt = 0
        subCnt = 0
        ' Both counts start at -1 so that, when ConfigSelect returns "NG", the later loops over 0
        ' To count never run and each DeviceIcon entry gets an empty main array.
        wDeviceIcon_Cnt = -1
        wDeviceIcon2_Cnt = -1

        Config_Class.KeyD_Config.M90_configname = "DevIcon"

        If Config_Class.ConfigSelect(16, Config_Class.KeyD_Config, "") = "NG" Then

        Else

            wDeviceIcon_Cnt = Config_Class.GetConfig_Cnt
            wDeviceIcon2_Cnt = Config_Class.GetConfig_Cnt
            ' Both arrays are sized to hold every loaded row, because the split between main and
            ' sub rows is not known yet; only their leading slots get filled, and the counts are
            ' trimmed after the loop.
            ReDim wDeviceIcon(wDeviceIcon_Cnt)
            ReDim wDeviceIcon2(wDeviceIcon2_Cnt)
            For I91 = 0 To wDeviceIcon_Cnt
                work = Config_Class.Get_Back_Config(I91).M90_yobi1
                ' Rows whose marker is anything other than "1", "2" or "3" are dropped here.
                If work <> "1" AndAlso work <> "2" Then
                    If work = "3" Then
                        '履歴更新区分
                        wDeviceIcon2(subCnt) = Config_Class.Get_Back_Config(I91)
                        subCnt = subCnt + 1
                    End If
                    Continue For
                End If

                wDeviceIcon(mainCnt) = Config_Class.Get_Back_Config(I91)
                mainCnt = mainCnt + 1
            Next

            ' The counts become the last filled indices: 5 main rows and 2 sub rows give 4 and 1,
            ' and a kind with no rows gives -1.
            wDeviceIcon_Cnt = mainCnt - 1
            wDeviceIcon2_Cnt = subCnt - 1
        End If
        Config_Class = Nothing

        ' Index 0 is left unused, because device types are numbered from 1 to match
        ' M90_devicechange; 3 combo items give filled entries 1 to 3.
        ReDim DeviceIcon(Cmb_DeviceChange.Items.Count)

        For I92 = 1 To Cmb_DeviceChange.Items.Count
            ReDim DeviceIcon(I92).MainDeviceIcon(wDeviceIcon_Cnt)
            Sub_i = 0
            For Main_i = 0 To wDeviceIcon_Cnt
                ' Each slot gets room for at least ten sub-icons (0 to 9), and for every sub row
                ' when there are more. Sub_i never exceeds Main_i, so the slot
                ' written below already has this array.
                ReDim DeviceIcon(I92).MainDeviceIcon(Main_i).SubDeviceIcon(Math.Max(9, wDeviceIcon2_Cnt))
                ' mainCnt is reused here as the next free sub-icon index for the current main row.
                mainCnt = 0
                ' Matching rows are packed from slot 0 by Sub_i: if rows at positions 0 and 3 have
                ' devicechange 2, they land in slots 0 and 1 of DeviceIcon(2), and the trailing
                ' slots keep empty fields.
                If I92 = wDeviceIcon(Main_i).M90_devicechange Then

                    Select Case wDeviceIcon(Main_i).M90_yobi1
                        Case "1", "2"
                            DeviceIcon(I92).MainDeviceIcon(Sub_i).val = wDeviceIcon(Main_i).M90_value
                            DeviceIcon(I92).MainDeviceIcon(Sub_i).remarks = wDeviceIcon(Main_i).M90_remarks
                            DeviceIcon(I92).MainDeviceIcon(Sub_i).kinds = wDeviceIcon(Main_i).M90_yobi3
                            DeviceIcon(I92).MainDeviceIcon(Sub_i).List = wDeviceIcon(Main_i).M90_yobi30

                            If wDeviceIcon(Main_i).M90_yobi1 = "2" Then

                                ' A sub row is attached when its M90_value equals the main row's
                                ' kinds (its M90_yobi3). The ReDim above gives room for every sub
                                ' row, so this loop cannot overrun the array.
                                For I93 = 0 To wDeviceIcon2_Cnt
                                    If wDeviceIcon2(I93).M90_value = DeviceIcon(I92).MainDeviceIcon(Sub_i).kinds Then
                                        DeviceIcon(I92).MainDeviceIcon(Sub_i).SubDeviceIcon(mainCnt).val = wDeviceIcon2(I93).M90_value
                                        DeviceIcon(I92).MainDeviceIcon(Sub_i).SubDeviceIcon(mainCnt).remarks = wDeviceIcon2(I93).M90_remarks
                                        DeviceIcon(I92).MainDeviceIcon(Sub_i).SubDeviceIcon(mainCnt).kinds = wDeviceIcon2(I93).M90_yobi3
                                        mainCnt = mainCnt + 1

                                    End If
                                Next
                            End If
                            Sub_i = Sub_i + 1
                    End Select
                End If
            Next

        Next

    End Sub
    ''' <summary>
    ''' Copies the whole file into memory and builds the image from that copy, so the file is closed
    ''' when the Using block ends and is not held by the image. The MemoryStream stays open because
    ''' GDI+ images need their source stream for as long as they exist. A missing or unreadable file
    ''' raises the FileStream exception.
    ''' </summary>
    Public Shared Function CreateImage(ByVal filename As String) As Image

        Dim ImageObj As Drawing.Image
        Using FileObj As FileStream = New FileStream(filename, FileMode.Open, FileAccess.Read)
            Dim MemObj As New MemoryStream()
            FileObj.CopyTo(MemObj)
            MemObj.Position = 0
            ImageObj = System.Drawing.Image.FromStream(MemObj)
        End Using
        Return ImageObj

    End Function
End Class
