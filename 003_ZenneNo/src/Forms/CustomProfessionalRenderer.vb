' Supplies a color table for a ToolStripProfessionalRenderer, replacing five gradient colors of
' ProfessionalColorTable with values that can be edited in the designer. Each color lives in one
' private field. That field is written through an editable My* property and returned by the
' read-only base override of the same name, so a renderer painting with this table picks up
' whatever the designer set. The ShouldSerialize functions decide which of the five colors are
' written into designer code.
Imports System.ComponentModel

Namespace Forms

    ''' <summary>
    ''' システム上の既定のToolStripのレンダラーを実装するクラス
    ''' </summary>
    ''' <remarks></remarks>
    <TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Class CustomProfessionalRenderer
        Inherits ProfessionalColorTable

        ''' <summary>
        ''' The tool strip gradient runs AliceBlue, LightBlue, SteelBlue by default, while both
        ''' panel ends start at SystemColors.Control, a system color that follows the current
        ''' Windows settings.
        ''' </summary>
        Private _myToolStripGradientBegin As Color = Color.AliceBlue
        Private _myToolStripGradientMiddle As Color = Color.LightBlue
        Private _myToolStripGradientEnd As Color = Color.SteelBlue
        Private _myToolStripPanelGradientBegin As Color = System.Drawing.SystemColors.Control
        Private _myToolStripPanelGradientEnd As Color = System.Drawing.SystemColors.Control

        ''' <summary>
        ''' The designer pairs ShouldSerializeX with property X by name and writes X into generated
        ''' code only when the function returns True, so renaming either side breaks the pairing.
        ''' Comparing with SystemColors.Control means the AliceBlue default already returns True, so
        ''' this color is written out unless it is set to Control.
        ''' </summary>
        Protected Function ShouldSerializeMyToolStripGradientBegin() As Boolean
            Return Me._myToolStripGradientBegin <> System.Drawing.SystemColors.Control
        End Function

        Protected Function ShouldSerializeMyToolStripGradientMiddle() As Boolean
            Return Me._myToolStripGradientMiddle <> System.Drawing.SystemColors.Control
        End Function

        Protected Function ShouldSerializeMyToolStripGradientEnd() As Boolean
            Return Me._myToolStripGradientEnd <> System.Drawing.SystemColors.Control
        End Function

        ''' <summary>
        ''' For the two panel colors the comparison matches their initial value, so untouched panel
        ''' colors return False and stay out of generated code.
        ''' </summary>
        Protected Function ShouldSerializeMyToolStripPanelGradientBegin() As Boolean
            Return Me._myToolStripPanelGradientBegin <> System.Drawing.SystemColors.Control
        End Function

        Protected Function ShouldSerializeMyToolStripPanelGradientEnd() As Boolean
            Return Me._myToolStripPanelGradientEnd <> System.Drawing.SystemColors.Control
        End Function

        ''' <summary>
        ''' These setters store any Color unchecked, Color.Empty included, and the matching override
        ''' below returns exactly what was stored.
        ''' </summary>
        <Browsable(True), _
            Category("Extend - 表示"), _
            Description("ToolStripのグラデーション開始色を取得・設定する")> _
         Public Property MyToolStripGradientBegin() As Color
            Get
                Return Me._myToolStripGradientBegin
            End Get
            Set(ByVal value As Color)
                Me._myToolStripGradientBegin = value
            End Set
        End Property

        <Browsable(True), _
            Category("Extend - 表示"), _
            Description("ToolStripのグラデーション中間色を取得・設定する")> _
        Public Property MyToolStripGradientMiddle() As Color
            Get
                Return Me._myToolStripGradientMiddle
            End Get
            Set(ByVal value As Color)
                Me._myToolStripGradientMiddle = value
            End Set
        End Property

        <Browsable(True), _
           Category("Extend - 表示"), _
           Description("ToolStripのグラデーション終了色を取得・設定する")> _
       Public Property MyToolStripGradientEnd() As Color
            Get
                Return Me._myToolStripGradientEnd
            End Get
            Set(ByVal value As Color)
                Me._myToolStripGradientEnd = value
            End Set
        End Property

        <Browsable(True), _
           Category("Extend - 表示"), _
           Description("ToolStripPanelのグラデーション開始色を取得・設定する")> _
       Public Property MyToolStripPanelGradientBegin() As Color
            Get
                Return Me._myToolStripPanelGradientBegin
            End Get
            Set(ByVal value As Color)
                Me._myToolStripPanelGradientBegin = value
            End Set
        End Property

        <Browsable(True), _
          Category("Extend - 表示"), _
          Description("ToolStripPanelのグラデーション終了色を取得・設定する")> _
        Public Property MyToolStripPanelGradientEnd() As Color
            Get
                Return Me._myToolStripPanelGradientEnd
            End Get
            Set(ByVal value As Color)
                Me._myToolStripPanelGradientEnd = value
            End Set
        End Property

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' 以下、同じ名前の基底クラスのプロパティを非表示にしています
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        <Browsable(False)> _
        Public Overrides ReadOnly Property ToolStripGradientBegin() As Color
            Get
                ' The base property is read-only, so the override can only return the field;
                ' Browsable(False) hides the base-named entry so the property grid lists just the
                ' editable My* counterpart.
                Return Me._myToolStripGradientBegin
            End Get
        End Property

        <Browsable(False)> _
        Public Overrides ReadOnly Property ToolStripGradientMiddle() As Color
            Get
                Return Me._myToolStripGradientMiddle
            End Get
        End Property

        <Browsable(False)> _
        Public Overrides ReadOnly Property ToolStripGradientEnd() As Color
            Get
                Return Me._myToolStripGradientEnd
            End Get
        End Property

        <Browsable(False)> _
        Public Overrides ReadOnly Property ToolStripPanelGradientBegin() As Color
            Get
                Return Me._myToolStripPanelGradientBegin
            End Get
        End Property

        <Browsable(False)> _
        Public Overrides ReadOnly Property ToolStripPanelGradientEnd() As Color
            Get
                Return Me._myToolStripPanelGradientEnd
            End Get
        End Property


    End Class
End Namespace
