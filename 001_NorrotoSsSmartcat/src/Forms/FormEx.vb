' Base form that forces a house style onto its child controls on Load. LabelEx instances are
' restyled according to their three flags, tab controls get one font, and grids get fonts and left
' padding for text columns. The label passes run in the order default title, names, must title, so
' a label with several flags ends with the style applied last. Every routine returns in design
' mode, so the designer still shows designed values. SharedInfo keeps its own reference and also
' forwards it to the base.
Imports Norroto.West
Imports ZenneNo.MyApplication
Imports ZenneNo.Utility

Imports Norroto.Ss.Smartcat.MyApplication

Namespace Forms
    ''' <summary>
    ''' Formクラスを拡張するコントロール
    ''' </summary>
    Public Class FormEx
        Inherits Core.Forms.FormExBase


#Region "包括処理..."

#End Region
#Region "プロパティ..."
        ''' <summary>
        ''' Backing store for the shadowing property; the base class holds its own reference, and
        ''' the setter keeps the two in step.
        ''' </summary>
        Private _sharedInfo As SharedInformation = Nothing

        ''' <summary>
        ''' アプリケーションの中でフォーム間で引き渡されるデータ群を管理するクラス
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public Shadows Property SharedInfo() As SharedInformation
            Get
                Return Me._sharedInfo
            End Get
            Set(ByVal Value As SharedInformation)
                ' Both copies are set so that code reading through a FormEx reference or a
                ' base-class reference sees the same object. Because the property is Shadows, a
                ' base-typed reference uses the base property.
                Me._sharedInfo = Value
                MyBase.SharedInfo = Value
            End Set
        End Property

#End Region

#Region "メソッド - ロードイベント"
        ''' <summary>
        ''' IsDefaultTitleLabel defaults to True. A LabelEx that also has IsMustTitleLabel set
        ''' therefore receives the default title style first and the must-title style second, and
        ''' ends with the latter.
        ''' </summary>
        Private Sub FormEx_Load(sender As Object, e As EventArgs) Handles Me.Load
            ' デフォルトタイトルラベルのプロパティを初期設定に修正します。
            SetDefaultTitleLabelProperty()

            ' 項目名表示ラベルのプロパティを初期設定に修正します。
            SetNamesLabelProperty()

            ' 必須項目タイトルラベルの [MustTitleLabel] プロパティを初期設定に修正します。
            SetMustTitleLabelProperty()

            ' このフォーム上のすべてのタブコントロールのフォントを統一します。
            SetTabControl()

            ' このフォーム上のすべてのデータグリッドビューのColumn.DefaultCellStyle.Paddingプロパティに
            ' デフォルト値を設定します。ただし、控えめな設定で足りない分の余白は第二弾実施１．２を参考に
            SetDataGridView()

        End Sub

#End Region
#Region "メソッド - デフォルトタイトルラベルのプロパティを初期設定に修正します。"
        ''' <summary>
        ''' Public so a form can call it again for labels added after Load. Among the controls
        ''' returned by SharedControl.GetChildControls, only labels flagged IsDefaultTitleLabel are
        ''' changed.
        ''' </summary>
        Public Sub SetDefaultTitleLabelProperty()
            If Me.DesignMode Then
                Exit Sub
            End If
            For Each labelData As LabelEx In (From x In SharedControl.GetChildControls(Me).OfType(Of LabelEx)() _
                                          Where x.IsDefaultTitleLabel = True)
                ' Delegates to the per-label overload, which holds the actual style values.
                SetDefaultTitleLabelProperty(labelData)
            Next

        End Sub

        ''' <summary>
        ''' Applies the style to the given label whatever its flags are.
        ''' </summary>
        Public Sub SetDefaultTitleLabelProperty(ByVal lbl As LabelEx)
            If Me.DesignMode Then
                Exit Sub
            End If
            ' ベースプロパティの設定
            With lbl
                ' Fore color is set for patterns A to C and border size for A and B only; the
                ' remaining pattern values keep what the label already had.
                .LabelStyle = Core.Forms.LabelExBase.LabelStyleList.Style_Title
                .LabelFillMode = Core.Forms.LabelExBase.LabelFillModeList.BorderFill
                .Padding = New Padding(3, 0, 0, 0)

                ' 各パターンプロパティの設定
                ' フォアカラーは全パターンほぼ同じ
                .PatternForeColorA = Color.MediumBlue
                .PatternForeColorB = Color.MediumBlue
                .PatternForeColorC = Color.MediumBlue

                ' バックカラーは控えめのほかはすべて同じ
                .PatternBackColorA = Color.LightCyan
                .PatternBackColorB = Color.FromArgb(174, 221, 249)
                .PatternBackColorC = Color.FromArgb(174, 221, 249)
                .PatternBackColorD = Color.FromArgb(174, 221, 249)

                ' 枠の色も同じでボーダーの太さはほかのコントロールと同じに設定
                .PatternBorderColorA = Color.DodgerBlue
                .PatternBorderColorB = Color.DodgerBlue
                .PatternBorderColorC = Color.DodgerBlue
                .PatternBorderColorD = Color.DodgerBlue
                .PatternBorderSizeA = 1.0F
                .PatternBorderSizeB = 1.0F

                ' フォントはどのパターンも同じでサイズはフォーム上のテキストボックスと同じに設定します。
                .Font = New Font("MS UI Gothic", 12, FontStyle.Bold)

            End With

        End Sub

#End Region
#Region "メソッド - 項目名表示ラベルのプロパティを初期設定"
        ''' <summary>
        ''' 項目名表示ラベルのプロパティを初期設定に修正します。
        ''' </summary>
        Private Sub SetNamesLabelProperty()
            ' Unlike the other two label styles, this one is private and has no single-label
            ' overload, so it runs only from Load.
            If Me.DesignMode Then
                Exit Sub
            End If
            For Each labelData As LabelEx In (From x In SharedControl.GetChildControls(Me).OfType(Of LabelEx)() _
                                       Where x.IsNamesLabel = True)
                With labelData
                    .LabelStyle = Core.Forms.LabelExBase.LabelStyleList.Style_Title
                    .LabelFillMode = Core.Forms.LabelExBase.LabelFillModeList.BorderFill
                    .Padding = New Padding(3, 0, 0, 0)

                    ' 各パターンプロパティの設定
                    ' フォアカラーは全パターンほぼ同じ
                    .PatternForeColorA = Color.DarkSlateBlue
                    .PatternForeColorB = Color.DarkSlateBlue
                    .PatternForeColorC = Color.DarkSlateBlue

                    ' バックカラーは控えめのほかはすべて同じ
                    .PatternBackColorA = Color.Linen
                    .PatternBackColorB = Color.Bisque
                    .PatternBackColorC = Color.Bisque
                    .PatternBackColorD = Color.Bisque

                    ' 枠の色も同じでボーダーの太さはほかのコントロールと同じに設定
                    .PatternBorderColorA = Color.Orange
                    .PatternBorderColorB = Color.DarkOrange
                    .PatternBorderColorC = Color.DarkOrange
                    .PatternBorderColorD = Color.DarkOrange
                    .PatternBorderSizeA = 1.0F
                    .PatternBorderSizeB = 1.0F

                    ' フォントはどのパターンも同じでサイズはフォーム上のテキストボックスと同じに設定します。
                    .Font = New Font("MS UI Gothic", 12, FontStyle.Bold)

                End With
            Next

        End Sub

#End Region
#Region "メソッド - 必須項目タイトルラベルの [MustTitleLabel] プロパティを初期設定に修正します。"
        ''' <summary>
        ''' 必須項目タイトルラベルの [MustTitleLabel] プロパティを初期設定に修正します。
        ''' </summary>
        Public Sub SetMustTitleLabelProperty()
            If Me.DesignMode Then
                Exit Sub
            End If
            For Each labelData As LabelEx In (From x In SharedControl.GetChildControls(Me).OfType(Of LabelEx)() _
                                          Where x.IsMustTitleLabel = True)
                SetMustTitleLabelProperty(labelData)
            Next

        End Sub

        ''' <summary>
        ''' Per-label overload, applied regardless of the label's flags.
        ''' </summary>
        Public Sub SetMustTitleLabelProperty(ByVal lbl As LabelEx)
            If Me.DesignMode Then
                Exit Sub
            End If
            With lbl
                ' ベースプロパティの設定
                .LabelStyle = Core.Forms.LabelExBase.LabelStyleList.Style_Title
                .LabelFillMode = Core.Forms.LabelExBase.LabelFillModeList.BorderFill
                .Padding = New Padding(3, 0, 0, 0)

                ' 各パターンプロパティの設定
                ' Aパターンはフォアカラーが白。
                ' Bパターン以降はフォアカラーが黒で、一部背景も弱めに変更。ボーダーはすべて同じ
                .PatternForeColorA = Color.White
                .PatternBackColorA = Color.SkyBlue
                .PatternBackColorB = Color.DodgerBlue
                .PatternBackColorC = Color.DodgerBlue
                .PatternBackColorD = Color.DodgerBlue
                .PatternBorderColorA = SystemColors.HotTrack
                .PatternBorderColorB = Color.MediumBlue
                .PatternBorderColorC = Color.MediumBlue
                .PatternBorderColorD = Color.MediumBlue
                .PatternBorderSizeA = 1.0F
                .PatternBorderSizeB = 1.0F
                .PatternForeColorA = Color.White
                ' Patterns B and C get black text while A stays white; pattern D's fore color is
                ' not touched.
                .PatternForeColorB = Color.Black
                .PatternForeColorC = Color.Black

                ' フォントはどのパターンも同じでサイズはフォーム上のテキストボックスと同じに設定します。
                .Font = New Font("MS UI Gothic", 12, FontStyle.Bold)

            End With
        End Sub

#End Region
#Region "メソッド - タブコントロールのフォントを統一します"
        ''' <summary>
        ''' Only TabControl instances among the GetChildControls results are affected, and each gets
        ''' a new 12-point regular font.
        ''' </summary>
        Private Sub SetTabControl()
            If Me.DesignMode Then
                Exit Sub
            End If

            'Tabのフォント統一
            For Each objTab In From x In SharedControl.GetChildControls(Me).OfType(Of TabControl)() Select (x)
                objTab.Font = New Font("MS UI Gothic", 12)
            Next

        End Sub
#End Region
#Region "メソッド - このフォーム上のすべてのデータグリッドビューの個別設定をデフォルト設定に書き換えます"
        ''' <summary>
        ''' このフォーム上のすべてのデータグリッドビューのColumn.DefaultCellStyle.Paddingプロパティに
        ''' デフォルト値を設定します。ただし、控えめな設定で足りない分の余白は第二弾実施１．２を参考に
        ''' 各フォームで個別に実装すること、とします。
        ''' </summary>
        Private Sub SetDataGridView()
            If Me.DesignMode Then
                Exit Sub
            End If

            ' <---- パディングを常に設定
            For Each objDgv In From x In SharedControl.GetChildControls(Me).OfType(Of DataGridView)() Select (x)
                ' Each TextBox column whose left padding is 0 gets 4, with the other sides
                ' unchanged. For example, (0,2,0,2) becomes (4,2,0,2), while (6,0,0,0) is left
                ' alone. Other column types are skipped, and running it again changes nothing
                ' further.
                For colIdx As Integer = 0 To objDgv.Columns.Count - 1
                    Dim pd As Padding = objDgv.Columns(colIdx).DefaultCellStyle.Padding
                    Dim _padding = New Padding(pd.Left, pd.Top, pd.Right, pd.Bottom)
                    If TypeOf objDgv.Columns(colIdx) Is DataGridViewTextBoxColumn Then
                        If _padding.Left = 0 Then
                            _padding.Left = 4
                            ' Padding is a structure, so the change takes effect only when the
                            ' modified copy is assigned back to the column's style.
                            objDgv.Columns(colIdx).DefaultCellStyle.Padding = _padding
                        End If
                    End If
                Next
                ' ヘッダテキストサイズの変更を追加
                objDgv.ColumnHeadersDefaultCellStyle.Font = New Font("MS UI Gothic", 9)
                ' Header and cell fonts are overwritten with 9-point fonts on every grid,
                ' replacing any designer settings.
                objDgv.DefaultCellStyle.Font = New Font("MS UI Gothic", 9)

            Next

        End Sub
#End Region

    End Class
End Namespace
