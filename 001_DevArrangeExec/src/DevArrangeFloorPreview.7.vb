' Nested value types for the floor preview form, kept in a partial part of the form class.
' RemarksInfoType groups the six controls that make up one sticky note and shows or hides them
' together. AdjustmentInfo_Type and ShapeArrange_Type hold per-item placement data, and each has a
' Clear method that resets it to known defaults. DepartMaster_Type and FloorScrollIni_Type are
' plain records with no behaviour.
Option Explicit On
Option Strict On
Imports System.Drawing.Drawing2D
Imports DevClassLib
Imports DevClassLib.UnitCommonFunc
Imports DevClassLib.My

Partial Public Class DevArrangeFloorPreview
    Inherits System.Windows.Forms.Form

#Region "付箋関係構造体"
    Partial Private Structure RemarksInfoType
        Dim LblRemarks As Label             '付箋ラベル
        Dim LblRemarksBack As Label         '付箋バックラベル
        Dim PicTate As PictureBox           '縦台紙ピクチャー
        Dim PicTateBack As PictureBox       '縦台紙裏面ピクチャー(トレース用)
        Dim PicYoko As PictureBox          '横台紙ピクチャー
        Dim PicYokoBack As PictureBox       '横台紙裏面ピクチャー(トレース用)

        ''' <summary>
        ''' 付箋非表示
        ''' </summary>
        Public Sub HideCtrl()
            ' The controls are touched only when HasCtrl returns True, so a note whose controls
            ' were never assigned is skipped rather than dereferenced.
            If HasCtrl() Then
                LblRemarks.Hide()             '付箋ラベル
                LblRemarksBack.Hide()         '付箋バックラベル
                PicTate.Hide()           '縦台紙ピクチャー
                PicTateBack.Hide()       '縦台紙裏面ピクチャー(トレース用)
                PicYoko.Hide()          '横台紙ピクチャー
                PicYokoBack.Hide()       '横台紙裏面ピクチャー(トレース用)
            End If
        End Sub

        ''' <summary>
        ''' 付箋表示
        ''' </summary>
        Public Sub ShowCtrl()
            ' Uses the same HasCtrl guard as HideCtrl, and shows all six controls together so the
            ' label, its back label and both mounts stay in step.
            If HasCtrl() Then
                LblRemarks.Show()             '付箋ラベル
                LblRemarksBack.Show()         '付箋バックラベル
                PicTate.Show()           '縦台紙ピクチャー
                PicTateBack.Show()       '縦台紙裏面ピクチャー(トレース用)
                PicYoko.Show()          '横台紙ピクチャー
                PicYokoBack.Show()       '横台紙裏面ピクチャー(トレース用)
            End If
        End Sub
    End Structure
#End Region
    ''' <summary>
    ''' Holds the state of one department icon: its code, image, rectangle in pixels, database icon
    ''' positions and selection flag.
    ''' </summary>
    Private Structure AdjustmentInfo_Type
        Dim Mode As String                 'Edit; テキストに書き込み時の編集モード
        Dim IconIndex As Integer           '0: new, 1< ; At ImageListDepart
        Dim IconTag As String              'SECTION CODE
        Dim ArrangeCode As String          'PK
        Dim PicturePath As String          'Filename
        Dim DepartCode As String           'MSTに存在するSECTION CODE
        Dim DepartLeft As Integer          'Pixcel
        Dim DepartTop As Integer           'Pixcel
        Dim DepartWidth As Integer         'Pixcel
        Dim DepartHeight As Integer        'Pixcel
        Dim RidgeCode As String
        Dim DB_IconTop As Integer          'Pixcel
        Dim DB_IconLeft As Integer         'Pixcel
        Dim DB_SplitIconTop As Integer     'Pixcel
        Dim DB_SplitIconLeft As Integer    'Pixcel
        Dim StartPositionTop As Integer    'Pixcel
        Dim StartPositionLeft As Integer   'Pixcel
        Dim IsHighlight As Boolean         'Selected or Not

        ''' <summary>
        ''' Positions and indexes reset to -1 while sizes reset to 0, so -1 can be told apart from a
        ''' real coordinate of 0. For example, after Clear, DepartLeft is -1 and DepartWidth is 0.
        ''' </summary>
        Public Sub Clear()
            Mode = ""
            ' After Clear this is -1, which is neither the "new" value 0 nor an ImageListDepart
            ' index of 1 or more.
            IconIndex = -1
            IconTag = ""
            ArrangeCode = ""
            PicturePath = ""
            DepartCode = ""
            DepartLeft = -1
            DepartTop = -1
            DepartWidth = 0
            DepartHeight = 0
            RidgeCode = ""
            DB_IconTop = -1
            DB_IconLeft = -1
            DB_SplitIconTop = -1
            DB_SplitIconLeft = -1
            StartPositionTop = -1
            StartPositionLeft = -1
            IsHighlight = False
        End Sub
    End Structure

    ''' <summary>
    ''' Describes one room shape shown in a PictureBox, keyed by RoomCode, with an integer position
    ''' and size.
    ''' </summary>
    Private Structure ShapeArrange_Type
        Dim RoomCode As String            'PK
        Dim Picture As PictureBox
        Dim ShapeName As String
        Dim ShapeColor As String
        Dim IsFixedAspect As Boolean
        Dim Status As String
        Dim ShapeLeft As Integer
        Dim ShapeTop As Integer
        Dim ShapeWidth As Integer
        Dim ShapeHeight As Integer

        ''' <summary>
        ''' Clear drops the PictureBox reference and sets IsFixedAspect to True. Every other field
        ''' is reset to an empty string or zero.
        ''' </summary>
        Public Sub Clear()
            RoomCode = ""
            Picture = Nothing
            ShapeName = ""
            ShapeColor = ""
            IsFixedAspect = True
            Status = ""
            ShapeLeft = 0
            ShapeTop = 0
            ShapeWidth = 0
            ShapeHeight = 0
        End Sub
    End Structure

    ''' <summary>
    ''' 部門Master Data
    ''' </summary>
    Private Structure DepartMaster_Type
        Dim DepartCode As String
        Dim DepartName As String
        Dim ShortName1 As String
        Dim RidgeCode As String
        Dim Yobi4 As String
        Dim Yobi5 As String
        Dim BaseImageFile As String
    End Structure

    ''' <summary>
    ''' Pairs an image file name with a Left and Top offset in integer units.
    ''' </summary>
    Private Structure FloorScrollIni_Type
        Dim ImageFileName As String
        Dim Left As Integer
        Dim Top As Integer
    End Structure


End Class
