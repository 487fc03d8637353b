''' <summary>
''' 棚卸表：1つのフロア図面（ParaBlockName＝図面ファイル名の最初の "." まで）の部署のうち、
''' 部署コードが ParaOrgCode で始まるものの端末と棚卸の印（yobi5）。ParaDeviceChange はアイコン切替。
''' </summary>
Public Class DevStokList
    Inherits DevArrangeAllList2

    Private R_OrgCode As String
    Private R_DeviceChange As String

    ''' <summary>
    ''' Builds the base list in "Block" mode for ParaBlockName and keeps the department prefix and
    ''' icon set for the two overrides below.
    ''' </summary>
    Public Sub New(ByVal ParaOrgCode As String, ByVal ParaMode As Integer, ByVal ParaBlockName As String, ByVal ParaDeviceChange As String)
        MyBase.New(ParaMode, "Block", ParaBlockName)
        R_OrgCode = ParaOrgCode
        R_DeviceChange = ParaDeviceChange
        Text = "棚卸表（" & ParaBlockName & "）"
    End Sub

    ''' <summary>
    ''' This is a prefix match, so an empty R_OrgCode accepts every department code; "12" accepts
    ''' "1203" but not "2120".
    ''' </summary>
    Protected Overrides Function Block_Depart(ByVal departCode As String) As Boolean
        Return departCode.StartsWith(R_OrgCode)
    End Function

    Protected Overrides Function Block_DeviceChange() As String
        Return R_DeviceChange
    End Function

End Class
