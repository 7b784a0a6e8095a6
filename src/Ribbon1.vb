Imports System.Runtime
Imports System.Threading.Thread
Imports System.Activator
Imports System.Math
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing.Color
Imports System.Drawing.Font
Imports System.Drawing.GraphicsUnit
Imports excel = Microsoft.Office.Interop.Excel
Imports vb = Microsoft.VisualBasic
Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Defines an Excel workbook ribbon tab with three groups of buttons and dropdowns, plus the
    ''' fields that hold drawing state for as long as the ribbon instance lives. New(container) runs
    ''' New(), which builds the base from the ribbon factory and then calls InitializeComponent to
    ''' create and arrange every control. Dispose releases the component container before the base
    ''' class. The arrays are sized from constants, so each has one more slot than its declared
    ''' bound.
    ''' </summary>
    Dim InBuff As String
    Dim iErr As Integer        'if iErr = 0 終了；表示なし //if iErr = -1 終了；表示メッセージあり
    Dim iBug As Integer        'デバック用; if iBug = 0 通常運転； if iBug = 9999 デバックモード
    Dim iLicense As Integer    ' if iLicense = 1 有効　//  //if iLicense = 0　無効
    ''' <summary>
    ''' Mark has 10 × 48 = 480 slots, and its second index runs 0 to 47, the same range as
    ''' NumaAlphb.
    ''' </summary>
    Dim Mark(9, 47) As String                    '特殊な記号
    Dim NumaAlphb(47) As String
    ''' <summary>
    ''' Equals standard gravity in m/s²: 10 kgf × 9.80665 = 98.0665 N.
    ''' </summary>
    Const SIrate = 9.80665

    '################# CAD 2D #################################################

    Dim iRowDebug As Integer
    ''' <summary>
    ''' Field initializers run in every constructor right after MyBase.New, so these values are set
    ''' before InitializeComponent runs.
    ''' </summary>
    Dim iRowPt_2D As Integer = 41
    Dim iRowElm_2D As Integer = 45

    Dim gColor As System.Drawing.Color                 '色
    ''' <summary>
    ''' The four font arrays are Object-typed, with four slots indexed 0 to 3.
    ''' </summary>
    Dim FontName(3) As Object
    Dim FontBold(3) As Object
    Dim FontItalic(3) As Object
    Dim FontSizeInPoints(3) As Object

    ''' <summary>
    ''' Four slots, indexed 0 to 3, the same range as the last index of Xo, Yo, Scale and the font
    ''' arrays.
    ''' </summary>
    Dim InFD As Integer() = {0, 0, 0, 0}  'ワークシートファイル 1 = File open
    Dim iPss As Integer         'シート用
    Dim Xo(3) As Double          'X原点
    Dim Yo(3) As Double          'Y原点
    ''' <summary>
    ''' Scale holds 3 × 4 = 12 values, and its second index matches the 0 to 3 range of Xo and Yo.
    ''' </summary>
    Dim Scale(2, 3) As Double      'scale
    ''' <summary>
    ''' Each colour table holds 7 × 4 = 28 integers.
    ''' </summary>
    Dim iRed(6, 3) As Integer      '赤色　要らない？
    Dim iGreen(6, 3) As Integer    '緑色　要らない?
    Dim iBlue(6, 3) As Integer     '青色　要らない?
    ''' <summary>
    ''' 3 × 4 = 12 counts, with the same shape as Scale.
    ''' </summary>
    Dim iSpNOut(2, 3) As Integer   'シートに出力するfx個数


    ''' <summary>
    ''' Three Single values, indexed 0 to 2, separate from the Double Scale table.
    ''' </summary>
    Dim cScale(2) As Single ' scale
    Dim cUo As Single ' x方向の移動量
    Dim cVo As Single ' y方向の移動量
    Dim cThk As Single ' Line thickness
    ''' <summary>
    ''' Four integers, indexed 0 to 3.
    ''' </summary>
    Dim cCr(3) As Integer ' color
    Dim cLnKd As String ' 線種類


    ''' <summary>
    ''' Each region table is 3 × 4 Single values.
    ''' </summary>
    Dim RegA4_U(2, 3) As Single
    Dim RegA4_V(2, 3) As Single

    Dim xMin As Double
    Dim xMax As Double
    Dim yMin As Double
    Dim yMax As Double

    ''' <summary>
    ''' With a bound of 10, each Lines array sized by these constants has 11 slots, indexed 0 to 10.
    ''' </summary>
    Const MaxPt_Ln = 10
    Const MaxLine_Ln = 10
    Const MaxCmd_Ln = 10


    'This region is members of 2D
    Dim nPt_2D As Integer
    ''' <summary>
    ''' MaxPt_2D and MaxElm_2D are upper bounds, so each 2D array has one slot more than the
    ''' constant.
    ''' </summary>
    Dim PtN_2D(MaxPt_2D) As String
    Dim PtX_2D(MaxPt_2D) As Double
    Dim PtY_2D(MaxPt_2D) As Double
    Dim nElm_2D As Integer
    Dim ElmN_2D(MaxElm_2D) As String
    Dim KofE_2D(MaxElm_2D) As String
    Dim Cmt_2D(MaxElm_2D) As String
    Dim LnKd_2D(MaxElm_2D) As String
    Dim Thk_2D(MaxElm_2D) As Double
    Dim Rad_2D(MaxElm_2D) As Double
    Dim Rot_2D(MaxElm_2D) As Double
    ''' <summary>
    ''' Declared without As, so each slot is Object and can hold a value of any type.
    ''' </summary>
    Dim Cor_2D(MaxElm_2D)
    ''' <summary>
    ''' Also Object-typed; the first index runs 0 to 3.
    ''' </summary>
    Dim iCon_2D(3, MaxElm_2D)
    ''' <summary>
    ''' Integer-typed, unlike Cor_2D and iCon_2D, which are Object.
    ''' </summary>
    Dim iRowData_2D(MaxElm_2D) As Integer
    Dim NofCpy_2D(MaxElm_2D) As Integer
    Dim ElmNCopy_2D(MaxElm_2D) As String
    'This region is members of 2D
    Dim DxCopy_2D(MaxElm_2D) As Double
    Dim DyCopy_2D(MaxElm_2D) As Double
    Dim DtCopy_2D(MaxElm_2D) As Double

    '#########################################################

    Dim Rdxf(255) As Integer
    ''' <summary>
    ''' Like Rdxf and Bdxf, this has 256 entries, indexed 0 to 255.
    ''' </summary>
    Dim Gdxf(255) As Integer
    Dim Bdxf(255) As Integer
    Dim Regx(2) As Double
    Dim Regy(2) As Double
    Dim Scalx As Double
    Dim Scaly As Double


    'This region is Members of Fx 
    Const MaxEq_Fx = 2 ' Maximum number of Equation
    Dim nEq_Fx As Integer   ' Number of Equation
    Dim iRow_Fx(MaxEq_Fx) As Integer
    Dim Pwofn(MaxEq_Fx) As Integer 'Power of y: 1 for y = f(x), 2 for y² = f(x)
    Dim Cor_Fx(MaxEq_Fx) As Integer
    Dim Equation_Fx(MaxEq_Fx) As String   ' Equation(I) Number of equation specified.
    Dim Thk_Fx(MaxEq_Fx) As Double
    ''' <summary>
    ''' Each Fx point array holds (MaxEq_Fx + 1) × (MaxPt_Fx + 1) = 3 × 501 entries.
    ''' </summary>
    Dim OFlg1_Fx(MaxEq_Fx, MaxPt_Fx) As Integer
    Dim OFlg2_Fx(MaxEq_Fx, MaxPt_Fx) As Integer
    Dim PtX_Fx(MaxEq_Fx, MaxPt_Fx) As Double
    Dim PtY1_Fx(MaxEq_Fx, MaxPt_Fx) As Double
    Dim PtY2_Fx(MaxEq_Fx, MaxPt_Fx) As Double


    'This region is Members of Lines 
    Dim nPt_Ln As Integer
    Dim PtN_Ln(MaxPt_Ln) As String
    Dim PtX_Ln(MaxPt_Ln) As Double
    Dim PtY_Ln(MaxPt_Ln) As Double

    Dim nLine_Ln As Integer '  Number of Line elements
    Dim LineN_Ln(MaxLine_Ln) As String '  Line Name
    Dim LnKd_Ln(MaxLine_Ln) As String '  Line KIND
    Dim Thk_Ln(MaxLine_Ln) As Double '  Thickness
    Dim Cor_Ln(MaxLine_Ln) As Integer '   Colour　色Ｉ.Ｄ.
    ''' <summary>
    ''' 3 × 11 = 33 integer flags, indexed 0 to 2 by 0 to 10.
    ''' </summary>
    Dim iCon_Ln(2, MaxLine_Ln) As Integer '  Flag line Visible


    Dim nCmd_Ln As Integer
    Dim iRowCm(MaxCmd_Ln) As Integer
    Dim Cmd_Ln(MaxCmd_Ln) As String '  x,y,r,c,ex,ey,z,e,z   z should be define as "Z" (Capital)
    ''' <summary>
    ''' Each per-command array shares the 0 to 10 index range of Cmd_Ln.
    ''' </summary>
    Dim iCm1_Ln(MaxCmd_Ln) As Integer ' Commandで一番早い期数
    Dim iCm2_Ln(MaxCmd_Ln) As Integer
    Dim dCm2_Ln(MaxCmd_Ln) As Double
    Dim APtX_Ln(MaxCmd_Ln) As Double
    Dim APtY_Ln(MaxCmd_Ln) As Double
    Dim iAPt_Ln(MaxCmd_Ln) As Integer
    ''' <summary>
    ''' 3 × 11 integers.
    ''' </summary>
    Dim iLnPt_Ln(2, MaxCmd_Ln) As Integer
    Dim Leg_Ln(MaxCmd_Ln) As Double
    Dim Dst_Ln(MaxCmd_Ln) As Double
    ''' <summary>
    ''' LnPtX_Ln and LnPtY_Ln each hold 5 × 11 = 55 coordinates, with the first index running 0 to
    ''' 4.
    ''' </summary>
    Dim LnPtX_Ln(4, MaxCmd_Ln) As Double
    Dim LnPtY_Ln(4, MaxCmd_Ln) As Double

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor when only user code is
    ''' being debugged.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's own parameterless constructor, so InitializeComponent has
        ' built the controls before the container takes the ribbon.
        MyClass.New()

        'Windows フォーム デザイナーでのコンポーネント デザイン サポートに必要です。
        If (Not container Is Nothing) Then
            ' The container then disposes this ribbon along with itself.
            container.Add(Me)
        End If

    End Sub

    ''' <summary>
    ''' All construction paths pass through this constructor, because the container overload calls
    ''' it first.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base must be built with the ribbon factory first, because InitializeComponent
        ' creates every control through Me.Factory.
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'InitializeComponent はコンポーネント デザイナーで必要です。
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base class is disposed even if components.Dispose
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ribbon1))
        Dim RibbonDropDownItemImpl1 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl8 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl15 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl22 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl29 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl30 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl31 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl32 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl33 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl34 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl35 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl36 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl37 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl38 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl39 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl40 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl41 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl42 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl43 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl44 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl51 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl52 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl53 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl54 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl55 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl56 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl57 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl2 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl3 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl4 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl5 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl6 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl7 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Dim RibbonDropDownItemImpl9 As Microsoft.Office.Tools.Ribbon.RibbonDropDownItem = Me.Factory.CreateRibbonDropDownItem
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.Button2D = Me.Factory.CreateRibbonButton
        Me.ButtonFx = Me.Factory.CreateRibbonButton
        Me.ButtonLines = Me.Factory.CreateRibbonButton
        Me.Separator1 = Me.Factory.CreateRibbonSeparator
        Me.ButtonStReset = Me.Factory.CreateRibbonButton
        Me.DropDownColor = Me.Factory.CreateRibbonDropDown
        Me.ButtonFont = Me.Factory.CreateRibbonButton
        Me.Group2 = Me.Factory.CreateRibbonGroup
        Me.DropDownErase = Me.Factory.CreateRibbonDropDown
        Me.DropDownZoom = Me.Factory.CreateRibbonDropDown
        Me.Separator2 = Me.Factory.CreateRibbonSeparator
        Me.DropDownMoveUD = Me.Factory.CreateRibbonDropDown
        Me.DropDownMoveLR = Me.Factory.CreateRibbonDropDown
        Me.Group3 = Me.Factory.CreateRibbonGroup
        Me.ButtonDxf = Me.Factory.CreateRibbonButton
        Me.Label2 = Me.Factory.CreateRibbonLabel
        Me.Tab1.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Group3.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Groups.Add(Me.Group1)
        Me.Tab1.Groups.Add(Me.Group2)
        Me.Tab1.Groups.Add(Me.Group3)
        Me.Tab1.Label = "dalleTor"
        Me.Tab1.Name = "Tab1"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.Button2D)
        Me.Group1.Items.Add(Me.ButtonFx)
        Me.Group1.Items.Add(Me.ButtonLines)
        Me.Group1.Items.Add(Me.Separator1)
        Me.Group1.Items.Add(Me.ButtonStReset)
        Me.Group1.Items.Add(Me.DropDownColor)
        Me.Group1.Items.Add(Me.ButtonFont)
        Me.Group1.Label = "計算"
        Me.Group1.Name = "Group1"
        '
        'Button2D
        '
        Me.Button2D.Image = CType(resources.GetObject("Button2D.Image"), System.Drawing.Image)
        Me.Button2D.Label = "2Dの実行"
        Me.Button2D.Name = "Button2D"
        Me.Button2D.ShowImage = True
        '
        'ButtonFx
        '
        Me.ButtonFx.Image = CType(resources.GetObject("ButtonFx.Image"), System.Drawing.Image)
        Me.ButtonFx.Label = "Fxの実行"
        Me.ButtonFx.Name = "ButtonFx"
        Me.ButtonFx.ShowImage = True
        '
        'ButtonLines
        '
        Me.ButtonLines.Image = CType(resources.GetObject("ButtonLines.Image"), System.Drawing.Image)
        Me.ButtonLines.Label = "Linesの実行"
        Me.ButtonLines.Name = "ButtonLines"
        Me.ButtonLines.ShowImage = True
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        '
        'ButtonStReset
        '
        Me.ButtonStReset.Image = CType(resources.GetObject("ButtonStReset.Image"), System.Drawing.Image)
        Me.ButtonStReset.Label = "シートのリセット"
        Me.ButtonStReset.Name = "ButtonStReset"
        Me.ButtonStReset.ShowImage = True
        '
        'DropDownColor
        '
        Me.DropDownColor.Image = CType(resources.GetObject("DropDownColor.Image"), System.Drawing.Image)
        RibbonDropDownItemImpl1.Label = "再選択を可能にする"
        RibbonDropDownItemImpl8.Label = "1"
        RibbonDropDownItemImpl15.Label = "2"
        RibbonDropDownItemImpl22.Label = "3"
        RibbonDropDownItemImpl29.Label = "4"
        RibbonDropDownItemImpl30.Label = "5"
        RibbonDropDownItemImpl31.Label = "6"
        Me.DropDownColor.Items.Add(RibbonDropDownItemImpl1)
        Me.DropDownColor.Items.Add(RibbonDropDownItemImpl8)
        Me.DropDownColor.Items.Add(RibbonDropDownItemImpl15)
        Me.DropDownColor.Items.Add(RibbonDropDownItemImpl22)
        Me.DropDownColor.Items.Add(RibbonDropDownItemImpl29)
        Me.DropDownColor.Items.Add(RibbonDropDownItemImpl30)
        Me.DropDownColor.Items.Add(RibbonDropDownItemImpl31)
        Me.DropDownColor.Label = "色選択"
        Me.DropDownColor.Name = "DropDownColor"
        Me.DropDownColor.ShowImage = True
        '
        'ButtonFont
        '
        Me.ButtonFont.Image = CType(resources.GetObject("ButtonFont.Image"), System.Drawing.Image)
        Me.ButtonFont.Label = "フォントの設定"
        Me.ButtonFont.Name = "ButtonFont"
        Me.ButtonFont.ShowImage = True
        '
        'Group2
        '
        Me.Group2.Items.Add(Me.DropDownErase)
        Me.Group2.Items.Add(Me.DropDownZoom)
        Me.Group2.Items.Add(Me.Separator2)
        Me.Group2.Items.Add(Me.DropDownMoveUD)
        Me.Group2.Items.Add(Me.DropDownMoveLR)
        Me.Group2.Label = "図面操作"
        Me.Group2.Name = "Group2"
        '
        'DropDownErase
        '
        Me.DropDownErase.Image = CType(resources.GetObject("DropDownErase.Image"), System.Drawing.Image)
        RibbonDropDownItemImpl32.Label = "再選択を可能にする"
        RibbonDropDownItemImpl33.Label = "線"
        RibbonDropDownItemImpl34.Label = "円"
        RibbonDropDownItemImpl35.Label = "テキスト"
        RibbonDropDownItemImpl36.Label = "点名"
        RibbonDropDownItemImpl37.Label = "要素名"
        Me.DropDownErase.Items.Add(RibbonDropDownItemImpl32)
        Me.DropDownErase.Items.Add(RibbonDropDownItemImpl33)
        Me.DropDownErase.Items.Add(RibbonDropDownItemImpl34)
        Me.DropDownErase.Items.Add(RibbonDropDownItemImpl35)
        Me.DropDownErase.Items.Add(RibbonDropDownItemImpl36)
        Me.DropDownErase.Items.Add(RibbonDropDownItemImpl37)
        Me.DropDownErase.Label = "消去　　　"
        Me.DropDownErase.Name = "DropDownErase"
        Me.DropDownErase.ShowImage = True
        '
        'DropDownZoom
        '
        Me.DropDownZoom.Image = CType(resources.GetObject("DropDownZoom.Image"), System.Drawing.Image)
        RibbonDropDownItemImpl38.Label = "再選択を可能にする"
        RibbonDropDownItemImpl39.Label = "125"
        RibbonDropDownItemImpl40.Label = "110"
        RibbonDropDownItemImpl41.Label = "105"
        RibbonDropDownItemImpl42.Label = "95"
        RibbonDropDownItemImpl43.Label = "90"
        RibbonDropDownItemImpl44.Label = "75"
        Me.DropDownZoom.Items.Add(RibbonDropDownItemImpl38)
        Me.DropDownZoom.Items.Add(RibbonDropDownItemImpl39)
        Me.DropDownZoom.Items.Add(RibbonDropDownItemImpl40)
        Me.DropDownZoom.Items.Add(RibbonDropDownItemImpl41)
        Me.DropDownZoom.Items.Add(RibbonDropDownItemImpl42)
        Me.DropDownZoom.Items.Add(RibbonDropDownItemImpl43)
        Me.DropDownZoom.Items.Add(RibbonDropDownItemImpl44)
        Me.DropDownZoom.Label = "拡大縮小"
        Me.DropDownZoom.Name = "DropDownZoom"
        Me.DropDownZoom.ShowImage = True
        '
        'Separator2
        '
        Me.Separator2.Name = "Separator2"
        '
        'DropDownMoveUD
        '
        Me.DropDownMoveUD.Image = CType(resources.GetObject("DropDownMoveUD.Image"), System.Drawing.Image)
        RibbonDropDownItemImpl51.Label = "再選択を可能にする"
        RibbonDropDownItemImpl52.Label = "20"
        RibbonDropDownItemImpl53.Label = "10"
        RibbonDropDownItemImpl54.Label = "5"
        RibbonDropDownItemImpl55.Label = "-5"
        RibbonDropDownItemImpl56.Label = "-10"
        RibbonDropDownItemImpl57.Label = "-20"
        Me.DropDownMoveUD.Items.Add(RibbonDropDownItemImpl51)
        Me.DropDownMoveUD.Items.Add(RibbonDropDownItemImpl52)
        Me.DropDownMoveUD.Items.Add(RibbonDropDownItemImpl53)
        Me.DropDownMoveUD.Items.Add(RibbonDropDownItemImpl54)
        Me.DropDownMoveUD.Items.Add(RibbonDropDownItemImpl55)
        Me.DropDownMoveUD.Items.Add(RibbonDropDownItemImpl56)
        Me.DropDownMoveUD.Items.Add(RibbonDropDownItemImpl57)
        Me.DropDownMoveUD.Label = "上下移動"
        Me.DropDownMoveUD.Name = "DropDownMoveUD"
        Me.DropDownMoveUD.ShowImage = True
        '
        'DropDownMoveLR
        '
        Me.DropDownMoveLR.Image = CType(resources.GetObject("DropDownMoveLR.Image"), System.Drawing.Image)
        RibbonDropDownItemImpl2.Label = "再選択を可能にする"
        RibbonDropDownItemImpl3.Label = "20"
        RibbonDropDownItemImpl4.Label = "10"
        RibbonDropDownItemImpl5.Label = "5"
        RibbonDropDownItemImpl6.Label = "-5"
        RibbonDropDownItemImpl7.Label = "-10"
        RibbonDropDownItemImpl9.Label = "-20"
        Me.DropDownMoveLR.Items.Add(RibbonDropDownItemImpl2)
        Me.DropDownMoveLR.Items.Add(RibbonDropDownItemImpl3)
        Me.DropDownMoveLR.Items.Add(RibbonDropDownItemImpl4)
        Me.DropDownMoveLR.Items.Add(RibbonDropDownItemImpl5)
        Me.DropDownMoveLR.Items.Add(RibbonDropDownItemImpl6)
        Me.DropDownMoveLR.Items.Add(RibbonDropDownItemImpl7)
        Me.DropDownMoveLR.Items.Add(RibbonDropDownItemImpl9)
        Me.DropDownMoveLR.Label = "左右移動"
        Me.DropDownMoveLR.Name = "DropDownMoveLR"
        Me.DropDownMoveLR.ShowImage = True
        '
        'Group3
        '
        Me.Group3.Items.Add(Me.ButtonDxf)
        Me.Group3.Items.Add(Me.Label2)
        Me.Group3.Label = "Dxf出力"
        Me.Group3.Name = "Group3"
        '
        'ButtonDxf
        '
        Me.ButtonDxf.Image = CType(resources.GetObject("ButtonDxf.Image"), System.Drawing.Image)
        Me.ButtonDxf.Label = "Dxfの実行"
        Me.ButtonDxf.Name = "ButtonDxf"
        Me.ButtonDxf.ShowImage = True
        '
        'Label2
        '
        Me.Label2.Label = "　　[日本語不可]"
        Me.Label2.Name = "Label2"
        '
        'Ribbon1
        '
        Me.Name = "Ribbon1"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.Tab1)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.Group3.ResumeLayout(False)
        Me.Group3.PerformLayout()

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields. Assigning a new instance moves the
    ''' bindings to it.
    ''' </summary>
    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    ''' <summary>
    ''' Group1 shows Button2D, ButtonFx, ButtonLines, Separator1, ButtonStReset, DropDownColor and
    ''' ButtonFont in that order, because InitializeComponent adds them in that sequence.
    ''' </summary>
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Button2D As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonFx As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonLines As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonStReset As Microsoft.Office.Tools.Ribbon.RibbonButton
    ''' <summary>
    ''' DropDownColor has seven items. The first carries the same label as the first item of every
    ''' dropdown here, and the other six are labelled 1 to 6.
    ''' </summary>
    Friend WithEvents DropDownColor As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents ButtonFont As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Separator1 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    ''' <summary>
    ''' Group2 holds DropDownErase, DropDownZoom, Separator2, DropDownMoveUD and DropDownMoveLR, in
    ''' that order.
    ''' </summary>
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    ''' <summary>
    ''' After the shared first item, DropDownErase lists five entries.
    ''' </summary>
    Friend WithEvents DropDownErase As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    ''' <summary>
    ''' The zoom labels after the first item are 125, 110, 105, 95, 90 and 75, with none at 100.
    ''' </summary>
    Friend WithEvents DropDownZoom As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents Separator2 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    ''' <summary>
    ''' DropDownMoveUD and DropDownMoveLR carry the same six labels after the first item: 20, 10, 5,
    ''' -5, -10 and -20.
    ''' </summary>
    Friend WithEvents DropDownMoveUD As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents DropDownMoveLR As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    ''' <summary>
    ''' Group3 holds only ButtonDxf and the text label Label2.
    ''' </summary>
    Friend WithEvents Group3 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonDxf As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Label2 As Microsoft.Office.Tools.Ribbon.RibbonLabel
End Class
