' Names and numbers for reading and writing DXF text data, plus the small containers that hold it.
' DirectDXFConstants collects the section, table, entity, object and subclass names, the "$"
' header variable names, and the numeric group codes that label each value. A value is kept as a
' DirectDXFItemValue, which pairs one group code with its text. DirectDXFItemValueCollection keeps
' those pairs in order and looks them up by code and by occurrence. DirectDXFItem gives such a
' collection a name, and DirectDXFLayerDatas holds a line style, a color and a DXF name per layer.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' DirectDXF用定数群
''' </summary>
Public Class DirectDXFConstants

    ''' <summary>
    ''' Name of the section that holds the drawing's header variables. In DXF each header variable
    ''' name begins with "$", and its value follows under its own group codes, which is why every H_
    ''' constant below keeps the "$" prefix in the string.
    ''' </summary>
    Public Const [HEADER] As String = "HEADER"
    Public Const [H_ACADVER] As String = "$ACADVER"
    Public Const [H_ANGBASE] As String = "$ANGBASE"
    Public Const [H_ANGDIR] As String = "$ANGDIR"
    Public Const [H_ATTDIA] As String = "$ATTDIA"
    Public Const [H_ATTMODE] As String = "$ATTMODE"
    Public Const [H_ATTREQ] As String = "$ATTREQ"
    Public Const [H_AUNITS] As String = "$AUNITS"
    Public Const [H_AUPREC] As String = "$AUPREC"
    Public Const [H_AXISMODE] As String = "$AXISMODE"
    Public Const [H_AXISUNIT] As String = "$AXISUNIT"
    Public Const [H_BLIPMODE] As String = "$BLIPMODE"
    Public Const [H_CECOLOR] As String = "$CECOLOR"
    Public Const [H_CELTYPE] As String = "$CELTYPE"
    Public Const [H_CHAMFERA] As String = "$CHAMFERA"
    Public Const [H_CHAMFERB] As String = "$CHAMFERB"
    Public Const [H_CLAYER] As String = "$CLAYER"
    Public Const [H_COORDS] As String = "$COORDS"
    Public Const [H_DIMALT] As String = "$DIMALT"
    Public Const [H_DIMALTD] As String = "$DIMALTD"
    Public Const [H_DIMALTF] As String = "$DIMALTF"
    Public Const [H_DIMAPOST] As String = "$DIMAPOST"
    Public Const [H_DIMASO] As String = "$DIMASO"
    Public Const [H_DIMASZ] As String = "$DIMASZ"
    Public Const [H_DIMBLK] As String = "$DIMBLK"
    Public Const [H_DIMBLK1] As String = "$DIMBLK1"
    Public Const [H_DIMBLK2] As String = "$DIMBLK2"
    Public Const [H_DIMCEN] As String = "$DIMCEN"
    Public Const [H_DIMCLRD] As String = "$DIMCLRD"
    Public Const [H_DIMCLRE] As String = "$DIMCLRE"
    Public Const [H_DIMCLRT] As String = "$DIMCLRT"
    Public Const [H_DIMDLE] As String = "$DIMDLE"
    Public Const [H_DIMDLI] As String = "$DIMDLI"
    Public Const [H_DIMEXE] As String = "$DIMEXE"
    Public Const [H_DIMEX0] As String = "$DIMEX0"
    Public Const [H_DIMGAP] As String = "$DIMGAP"
    Public Const [H_DIMLFAC] As String = "$DIMLFAC"
    Public Const [H_DIMLIM] As String = "$DIMLIM"
    Public Const [H_DIMPOST] As String = "$DIMPOST"
    Public Const [H_DIMRND] As String = "$DIMRND"
    Public Const [H_DIMSAH] As String = "$DIMSAH"
    Public Const [H_DIMSCALE] As String = "$DIMSCALE"
    Public Const [H_DIMSE1] As String = "$DIMSE1"
    Public Const [H_DIMSE2] As String = "$DIMSE2"
    Public Const [H_DIMSHO] As String = "$DIMSHO"
    Public Const [H_DIMSOXD] As String = "$DIMSOXD"
    Public Const [H_DIMSTYLE] As String = "$DIMSTYLE"
    Public Const [H_DIMTAD] As String = "$DIMTAD"
    Public Const [H_DIMTFAC] As String = "$DIMTFAC"
    Public Const [H_DIMTIH] As String = "$DIMTIH"
    Public Const [H_DIMTIX] As String = "$DIMTIX"
    Public Const [H_DIMTM] As String = "$DIMTM"
    Public Const [H_DIMTOFL] As String = "$DIMTOFL"
    Public Const [H_DIMTOH] As String = "$DIMTOH"
    Public Const [H_DIMTOL] As String = "$DIMTOL"
    Public Const [H_DIMTP] As String = "$DIMTP"
    Public Const [H_DIMTSZ] As String = "$DIMTSZ"
    Public Const [H_DIMTVP] As String = "$DIMTVP"
    Public Const [H_DIMTXT] As String = "$DIMTXT"
    Public Const [H_DIMZIN] As String = "$DIMZIN"
    Public Const [H_DWGCODEPAGE] As String = "$DWGCODEPAGE"
    Public Const [H_DRAGMODE] As String = "$DRAGMODE"
    Public Const [H_ELEVATION] As String = "$ELEVATION"
    Public Const [H_EXTMAX] As String = "$EXTMAX"
    Public Const [H_EXTMIN] As String = "$EXTMIN"
    Public Const [H_FILLETRAD] As String = "$FILLETRAD"
    Public Const [H_FILLMODE] As String = "$FILLMODE"
    Public Const [H_HANDLING] As String = "$HANDLING"
    Public Const [H_HANDSEED] As String = "$HANDSEED"
    Public Const [H_INSBASE] As String = "$INSBASE"
    Public Const [H_LIMCHECK] As String = "$LIMCHECK"
    Public Const [H_LIMMAX] As String = "$LIMMAX"
    Public Const [H_LIMMIN] As String = "$LIMMIN"
    Public Const [H_LTSCALE] As String = "$LTSCALE"
    Public Const [H_LUNITS] As String = "$LUNITS"
    Public Const [H_LUPREC] As String = "$LUPREC"
    Public Const [H_MAXACTVP] As String = "$MAXACTVP"
    Public Const [H_MENU] As String = "$MENU"
    Public Const [H_MIRRTEXT] As String = "$MIRRTEXT"
    Public Const [H_ORTHOMODE] As String = "$ORTHOMODE"
    Public Const [H_OSMODE] As String = "$OSMODE"
    Public Const [H_PDMODE] As String = "$PDMODE"
    Public Const [H_PDSIZE] As String = "$PDSIZE"
    Public Const [H_PELEVATION] As String = "$PELEVATION"
    Public Const [H_PEXTMAX] As String = "$PEXTMAX"
    Public Const [H_PEXTMIN] As String = "$PEXTMIN"
    Public Const [H_PLIMCHECK] As String = "$PLIMCHECK"
    Public Const [H_PLIMMAX] As String = "$PLIMMAX"
    Public Const [H_PLIMMIN] As String = "$PLIMMIN"
    Public Const [H_PLINEGEN] As String = "$PLINEGEN"
    Public Const [H_PUCSNAME] As String = "$PUCSNAME"
    Public Const [H_PUCSORG] As String = "$PUCSORG"
    Public Const [H_PUCSXDIR] As String = "$PUCSXDIR"
    Public Const [H_PUCSYDIR] As String = "$PUCSYDIR"
    Public Const [H_QTEXTMODE] As String = "$QTEXTMODE"
    Public Const [H_REGENMODE] As String = "$REGENMODE"
    Public Const [H_SHADEDGE] As String = "$SHADEDGE"
    Public Const [H_SHADEDIF] As String = "$SHADEDIF"
    Public Const [H_SKETCHINC] As String = "$SKETCHINC"
    Public Const [H_SKPOLY] As String = "$SKPOLY"
    Public Const [H_SPLFRAME] As String = "$SPLFRAME"
    Public Const [H_SPLINESEGS] As String = "$SPLINESEGS"
    Public Const [H_SPLINETYPE] As String = "$SPLINETYPE"
    Public Const [H_SURFTAB1] As String = "$SURFTAB1"
    Public Const [H_SURFTAB2] As String = "$SURFTAB2"
    Public Const [H_SURFTYPE] As String = "$SURFTYPE"
    Public Const [H_SURFU] As String = "$SURFU"
    Public Const [H_SURFV] As String = "$SURFV"
    Public Const [H_TDCREATE] As String = "$TDCREATE"
    Public Const [H_TDINDWG] As String = "$TDINDWG"
    Public Const [H_TDUPDATE] As String = "$TDUPDATE"
    Public Const [H_TDUSRTIMER] As String = "$TDUSRTIMER"
    Public Const [H_TEXTSIZE] As String = "$TEXTSIZE"
    Public Const [H_TEXTSTYLE] As String = "$TEXTSTYLE"
    Public Const [H_THICKNESS] As String = "$THICKNESS"
    Public Const [H_TILEMODE] As String = "$TILEMODE"
    Public Const [H_TRACEWID] As String = "$TRACEWID"
    Public Const [H_UCSNAME] As String = "$UCSNAME"
    Public Const [H_UCSORG] As String = "$UCSORG"
    Public Const [H_UCSXDIR] As String = "$UCSXDIR"
    Public Const [H_UCSYDIR] As String = "$UCSYDIR"
    Public Const [H_UNITMODE] As String = "$UNITMODE"
    Public Const [H_USERI1] As String = "$USERI1"
    Public Const [H_USERI2] As String = "$USERI2"
    Public Const [H_USERI3] As String = "$USERI3"
    Public Const [H_USERI4] As String = "$USERI4"
    Public Const [H_USERI5] As String = "$USERI5"
    Public Const [H_USERR1] As String = "$USERR1"
    Public Const [H_USERR2] As String = "$USERR2"
    Public Const [H_USERR3] As String = "$USERR3"
    Public Const [H_USERR4] As String = "$USERR4"
    Public Const [H_USERR5] As String = "$USERR5"
    Public Const [H_USERTIMER] As String = "$USERTIMER"
    Public Const [H_VISRETAIN] As String = "$VISRETAIN"
    Public Const [H_WORLDVIEW] As String = "$WORLDVIEW"

    ''' <summary>
    ''' Section names follow the DXF file order HEADER, CLASSES, TABLES, BLOCKS, ENTITIES, OBJECTS.
    ''' In the file each one is opened by SECTION and closed by ENDSEC.
    ''' </summary>
    Public Const [CLASSES] As String = "CLASSES"
    Public Const [C_CLASS] As String = "CLASS"
    ''' <summary>
    ''' Has the same text as RASTERVARIABLES in the OBJECTS group further down. Either constant
    ''' matches the same record name, so a comparison against one also succeeds for the other.
    ''' </summary>
    Public Const [C_RASTERVARIABLES] As String = "RASTERVARIABLES"

    Public Const [TABLES] As String = "TABLES"
    ''' <summary>
    ''' TABLE opens each symbol table inside the TABLES section, and ENDTAB closes it. The names
    ''' between them are the table types.
    ''' </summary>
    Public Const [TABLE] As String = "TABLE"
    Public Const [APPID] As String = "APPID"
    Public Const [BLOCK_RECORD] As String = "BLOCK_RECORD"
    Public Const [DIMSTYLE] As String = "DIMSTYLE"
    Public Const [LTYPE] As String = "LTYPE"
    Public Const [LAYER] As String = "LAYER"
    Public Const [STYLE] As String = "STYLE"
    Public Const [UCS] As String = "UCS"
    Public Const [VIEW] As String = "VIEW"
    Public Const [VPORT] As String = "VPORT"
    Public Const [ENDTAB] As String = "ENDTAB"

    Public Const [BLOCKS] As String = "BLOCKS"
    ''' <summary>
    ''' BLOCK and ENDBLK bracket one block definition inside the BLOCKS section.
    ''' </summary>
    Public Const [BLOCK] As String = "BLOCK"
    Public Const [ENDBLK] As String = "ENDBLK"

    Public Const [ENTITIES] As String = "ENTITIES"
    ''' <summary>
    ''' VB identifiers cannot start with a digit, so entity names such as "3DFACE" and "3DSOLID" get
    ''' spelled-out constant names while the string keeps the exact DXF entity name.
    ''' </summary>
    Public Const [THREEDFACE] As String = "3DFACE"
    Public Const [THREEDSOLID] As String = "3DSOLID"
    Public Const [ACAD_PROXY_ENTITY] As String = "ACAD_PROXY_ENTITY"
    Public Const [ARC] As String = "ARC"
    Public Const [ATTDEF] As String = "ATTDEF"
    Public Const [ATTRIB] As String = "ATTRIB"
    Public Const [BODY] As String = "BODY"
    Public Const [CIRCLE] As String = "CIRCLE"
    Public Const [DIMENSION] As String = "DIMENSION"
    Public Const [ELLIPSE] As String = "ELLIPSE"
    Public Const [HATCH] As String = "HATCH"
    Public Const [IMAGE] As String = "IMAGE"
    Public Const [INSERT] As String = "INSERT"
    Public Const [LEADER] As String = "LEADER"
    Public Const [LINE] As String = "LINE"
    Public Const [LWPOLYLINE] As String = "LWPOLYLINE"
    Public Const [MLINE] As String = "MLINE"
    Public Const [MTEXT] As String = "MTEXT"
    Public Const [OLEFRAME] As String = "OLEFRAME"
    Public Const [OLE2FRAME] As String = "OLE2FRAME"
    Public Const [POINT] As String = "POINT"
    Public Const [POLYLINE] As String = "POLYLINE"
    Public Const [RAY] As String = "RAY"
    Public Const [REGION] As String = "REGION"
    Public Const [SEQEND] As String = "SEQEND"
    Public Const [SHAPE] As String = "SHAPE"
    Public Const [SOLID] As String = "SOLID"
    Public Const [SPLINE] As String = "SPLINE"
    Public Const [TEXT] As String = "TEXT"
    Public Const [TOLERANCE] As String = "TOLERANCE"
    Public Const [TRACE] As String = "TRACE"
    Public Const [VERTEX] As String = "VERTEX"
    Public Const [VIEWPORT] As String = "VIEWPORT"
    Public Const [XLINE] As String = "XLINE"

    Public Const [OBJECTS] As String = "OBJECTS"
    Public Const [RASTERVARIABLES] As String = "RASTERVARIABLES"
    Public Const [IMAGEDEF] As String = "IMAGEDEF"
    Public Const [LAYOUT] As String = "LAYOUT"

    ''' <summary>
    ''' Structural markers. SECTION and ENDSEC wrap each section, and EOF ends the whole file. A
    ''' reader that stops on any name other than EOF would leave the data incomplete.
    ''' </summary>
    Public Const [SECTION] As String = "SECTION"
    Public Const [ENDSEC] As String = "ENDSEC"
    Public Const [EOF] As String = "EOF"

    ''' <summary>
    ''' Subclass marker strings, written under group code 100, the value of GC_サブクラスマーカー below.
    ''' Several may appear in one record, one for each class level, for example AcDbEntity followed
    ''' by AcDbLine.
    ''' </summary>
    Public Const [AcDbSymbolTableRecord] As String = "AcDbSymbolTableRecord"
    Public Const [AcDbLinetypeTableRecord] As String = "AcDbLinetypeTableRecord"
    Public Const [AcDbLayerTableRecord] As String = "AcDbLayerTableRecord"
    Public Const [AcDbTextStyleTableRecord] As String = "AcDbTextStyleTableRecord"
    Public Const [AcDbBlockBegin] As String = "AcDbBlockBegin"
    Public Const [AcDbBlockReference] As String = "AcDbBlockReference"
    Public Const [AcDbEntity] As String = "AcDbEntity"
    Public Const [AcDbArc] As String = "AcDbArc"
    Public Const [AcDbCircle] As String = "AcDbCircle"
    Public Const [AcDbLine] As String = "AcDbLine"
    Public Const [AcDbPolyline] As String = "AcDbPolyline"
    ''' <summary>
    ''' The constant name and the string differ by one letter. Code matching against a file compares
    ''' the string value "AcDb2dPolyline", never the identifier.
    ''' </summary>
    Public Const [AcDb2Polyline] As String = "AcDb2dPolyline"
    Public Const [AcDb3Polyline] As String = "AcDb3dPolyline"
    Public Const [AcDbSpline] As String = "AcDbSpline"
    Public Const [AcDbText] As String = "AcDbText"
    Public Const [AcDbMText] As String = "AcDbMText"
    Public Const [AcDbVertex] As String = "AcDbVertex"
    Public Const [AcDb2dVertex] As String = "AcDb2dVertex"
    Public Const [AcDb3dPolylineVertex] As String = "AcDb3dPolylineVertex"
    Public Const [AcDbOle2Frame] As String = "AcDbOle2Frame"
    Public Const [AcDbRasterVariables] As String = "AcDbRasterVariables"
    Public Const [AcDbRasterImage] As String = "AcDbRasterImage"
    Public Const [AcDbRasterImageDef] As String = "AcDbRasterImageDef"
    Public Const [AcDbRasterImageDefReactor] As String = "AcDbRasterImageDefReactor"

    ''' <summary>
    ''' Candidate values for the $ACADVER header variable, the H_ACADVER constant above. They are
    ''' compared or written as plain strings, so any exact-match check must use these spellings.
    ''' </summary>
    Public Const AutoCADVerAC1006 As String = "AC1006"
    Public Const AutoCADVerAC1009 As String = "AC1009"
    Public Const AutoCADVerAC1012 As String = "AC1012"
    Public Const AutoCADVerAC1014 As String = "AC1014"
    Public Const AutoCADVerAC1015 As String = "AC1015"
    Public Const AutoCADVerAC1018 As String = "AC1018"
    Public Const AutoCADVerAC1021 As String = "AC1021"
    Public Const AutoCADVerAC1024 As String = "AC1024"

    ''' <summary>
    ''' Line type names. CONTINUOUS denotes an unbroken line.
    ''' </summary>
    Public Const [LTYPE_CONTINUOUS] As String = "CONTINUOUS"
    Public Const [LTYPE_DOT] As String = "DOT"
    Public Const [LTYPE_DASHED] As String = "DASHED"
    Public Const [LTYPE_DASHDOT] As String = "DASHDOT"
    Public Const [LTYPE_DIVIDE] As String = "DIVIDE"

    ''' <summary>
    ''' Special names for a color or line type taken from the owning layer (BYLAYER) or from the
    ''' enclosing block (BYBLOCK), rather than set on the entity itself.
    ''' </summary>
    Public Const [BYLAYER] As String = "BYLAYER"
    Public Const [BYBLOCK] As String = "BYBLOCK"

    ''' <summary>
    ''' Default name used for the standard text style and dimension style entries.
    ''' </summary>
    Public Const [STANDARD] As String = "STANDARD"

    ''' <summary>
    ''' DXF always has a layer named "0". Entities with no layer assigned fall back to this name.
    ''' </summary>
    Public Const [DefaultLayerName] As String = "0"


    Public Enum DirextDXFTextStyleType As Byte
        None = 0
        Shape = 1
        VerticalText = 4
        Xref = 22
        ExternallyDependentXref = 50
        Referenced = 100
    End Enum

    ''' <summary>
    ''' The nine attachment points run row by row from top to bottom, and left, center, right within
    ''' each row. Only LeftTop is numbered; the rest auto-increment, so CenterMiddle = 5 and
    ''' RightBottom = 9. The row is (value − 1) \ 3 and the column is (value − 1) Mod 3; for
    ''' CenterMiddle, (5 − 1) \ 3 = 1 (middle row) and (5 − 1) Mod 3 = 1 (center column).
    ''' </summary>
    Public Enum DirextDXFMTextAttachPoint As Byte
        LeftTop = 1
        CenterTop
        RightTop
        LeftMiddle
        CenterMiddle
        RightMiddle
        LeftBottom
        CenterBottom
        RightBottom
    End Enum

    ''' <summary>
    ''' Numbered from 1 and auto-incremented, so TopToBottom = 3 and BottomToTop = 4.
    ''' </summary>
    Public Enum DirextDXFMTextDrawingDirection As Byte
        LeftToRight = 1
        RightToLeft
        TopToBottom
        BottomToTop
    End Enum


    ''' <summary>
    ''' Group codes are declared as Short. That covers every DXF code range, and it matches the type
    ''' of DirectDXFItemValue.GroupCode, so they can be passed to GetData and SetData without
    ''' conversion.
    ''' </summary>
    Public Const [GC_CLASSES_レコード名] As Short = 1
    Public Const [GC_CLASSES_Cクラス名] As Short = 2
    Public Const [GC_CLASSES_アプリケーション名] As Short = 3
    Public Const [GC_CLASSES_プロキシ能力フラグ] As Short = 90
    Public Const [GC_CLASSES_プロキシ能力フラグ2] As Short = 91
    Public Const [GC_CLASSES_プロキシフラグ] As Short = 280
    Public Const [GC_CLASSES_図形フラグ] As Short = 281

    ''' <summary>
    ''' Codes shared by many record types: 2 carries a name, and 5 carries the handle as hexadecimal
    ''' text.
    ''' </summary>
    Public Const [GC_タイプ名] As Short = 2
    Public Const [GC_ハンドル番号] As Short = 5

    ''' <summary>
    ''' Code 100 precedes each subclass marker string (the AcDb constants above). It can occur more
    ''' than once in one record, so look it up with the subIndex argument of GetData.
    ''' </summary>
    Public Const [GC_サブクラスマーカー] As Short = 100

    ''' <summary>
    ''' Within one table, code 70 is given two constant names, one for the table's entry count and
    ''' one for each entry's flags. They differ only by position: the table header holds the first,
    ''' each record holds the second.
    ''' </summary>
    Public Const [GC_LTYPE_線種数] As Short = 70
    Public Const [GC_LTYPE_線種名] As Short = 2
    Public Const [GC_LTYPE_標準フラグ] As Short = 70
    Public Const [GC_LTYPE_線種説明] As Short = 3
    Public Const [GC_LTYPE_位置合わせコード] As Short = 72
    Public Const [GC_LTYPE_ダッシュの長さ項目の数] As Short = 73
    ''' <summary>
    ''' In DXF, codes 40 to 49 carry real numbers, 70 to 79 carry 16-bit integers and 90 to 99 carry
    ''' 32-bit integers. All values are kept as text in DirectDXFItemValue.Data, so callers parse
    ''' them by these ranges.
    ''' </summary>
    Public Const [GC_LTYPE_パターン全体の長さ] As Short = 40
    ''' <summary>
    ''' Code 49 repeats once per dash element in a line type record. Read each one with GetData(49,
    ''' i) for i from 0 up to the count stored under code 73.
    ''' </summary>
    Public Const [GC_LTYPE_ダッシュの長さ] As Short = 49
    Public Const [GC_LTYPE_要素タイプ] As Short = 74

    ''' <summary>
    ''' As in LTYPE, code 70 serves both as the layer count in the table header and as the flags of
    ''' each layer record.
    ''' </summary>
    Public Const [GC_LAYER_画層数] As Short = 70
    Public Const [GC_LAYER_画層名] As Short = 2
    Public Const [GC_LAYER_標準フラグ] As Short = 70
    ''' <summary>
    ''' Code 62 is the color number. In DXF a negative value here marks the layer as turned off.
    ''' </summary>
    Public Const [GC_LAYER_色番号] As Short = 62
    Public Const [GC_LAYER_線種名] As Short = 6

    Public Const [GC_STYLE_文字スタイル数] As Short = 70
    Public Const [GC_STYLE_文字スタイル名] As Short = 2
    Public Const [GC_STYLE_標準フラグ] As Short = 70
    Public Const [GC_STYLE_固定文字高さ] As Short = 40
    Public Const [GC_STYLE_幅の係数] As Short = 41
    Public Const [GC_STYLE_傾斜角度] As Short = 50
    Public Const [GC_STYLE_文字作成フラグ] As Short = 71
    Public Const [GC_STYLE_最後に使用された高さ] As Short = 42
    Public Const [GC_STYLE_第1のフォント名] As Short = 3
    Public Const [GC_STYLE_第2のフォント名] As Short = 4

    ''' <summary>
    ''' Codes 10, 20 and 30 are the X, Y and Z parts of a record's primary point. The same triple
    ''' recurs for arcs, circles, lines, inserts and text below. Second and third points use
    ''' 11/21/31 and 12/22/32.
    ''' </summary>
    Public Const [GC_BLOCK_画層名] As Short = 8
    Public Const [GC_BLOCK_ブロック名] As Short = 2
    Public Const [GC_BLOCK_標準フラグ] As Short = 70
    Public Const [GC_BLOCK_挿入基点X] As Short = 10
    Public Const [GC_BLOCK_挿入基点Y] As Short = 20
    Public Const [GC_BLOCK_挿入基点Z] As Short = 30
    Public Const [GC_BLOCK_ブロック名2] As Short = 3
    Public Const [GC_BLOCK_外部参照図形のパス名] As Short = 1

    ''' <summary>
    ''' Codes common to all entities. 67 separates model space from paper space, 8 is the layer, 6
    ''' the line type, 62 the color and 48 the line type scale.
    ''' </summary>
    Public Const [GC_ENTITIES_空間区別] As Short = 67
    Public Const [GC_ENTITIES_画層名] As Short = 8
    Public Const [GC_ENTITIES_線種名] As Short = 6
    Public Const [GC_ENTITIES_色番号] As Short = 62
    Public Const [GC_ENTITIES_線種の尺度] As Short = 48
    ''' <summary>
    ''' 210, 220 and 230 are the extrusion direction vector. When they are absent, DXF takes the Z
    ''' axis (0, 0, 1).
    ''' </summary>
    Public Const [GC_ENTITIES_突出方向X] As Short = 210
    Public Const [GC_ENTITIES_突出方向Y] As Short = 220
    Public Const [GC_ENTITIES_突出方向Z] As Short = 230
    Public Const [GC_ENTITIES_オブジェクトの可視性] As Short = 60
    Public Const [GC_ENTITIES_イメージバイト数] As Short = 92

    ''' <summary>
    ''' Code 39 is thickness. It carries the same meaning in the ARC, CIRCLE, LINE, POLYLINE,
    ''' LWPOLYLINE and TEXT groups.
    ''' </summary>
    Public Const [GC_ARC_厚さ] As Short = 39
    Public Const [GC_ARC_中心X] As Short = 10
    Public Const [GC_ARC_中心Y] As Short = 20
    Public Const [GC_ARC_中心Z] As Short = 30
    Public Const [GC_ARC_半径] As Short = 40
    ''' <summary>
    ''' Arc angles under codes 50 and 51 are in degrees and run counterclockwise from the start
    ''' angle to the end angle.
    ''' </summary>
    Public Const [GC_ARC_開始角度] As Short = 50
    Public Const [GC_ARC_終了角度] As Short = 51

    Public Const [GC_CIRCLE_厚さ] As Short = 39
    Public Const [GC_CIRCLE_中心X] As Short = 10
    Public Const [GC_CIRCLE_中心Y] As Short = 20
    Public Const [GC_CIRCLE_中心Z] As Short = 30
    Public Const [GC_CIRCLE_半径] As Short = 40

    Public Const [GC_LINE_厚さ] As Short = 39
    Public Const [GC_LINE_始点X] As Short = 10
    Public Const [GC_LINE_始点Y] As Short = 20
    Public Const [GC_LINE_始点Z] As Short = 30
    Public Const [GC_LINE_終点X] As Short = 11
    Public Const [GC_LINE_終点Y] As Short = 21
    Public Const [GC_LINE_終点Z] As Short = 31

    ''' <summary>
    ''' Code 66 on INSERT flags that ATTRIB entities follow the insert. The reader then has to
    ''' consume records up to SEQEND.
    ''' </summary>
    Public Const [GC_INSERT_後続属性フラグ] As Short = 66
    Public Const [GC_INSERT_ブロック名] As Short = 2
    Public Const [GC_INSERT_挿入点X] As Short = 10
    Public Const [GC_INSERT_挿入点Y] As Short = 20
    Public Const [GC_INSERT_挿入点Z] As Short = 30
    Public Const [GC_INSERT_X尺度] As Short = 41
    Public Const [GC_INSERT_Y尺度] As Short = 42
    Public Const [GC_INSERT_Z尺度] As Short = 43
    Public Const [GC_INSERT_回転角度] As Short = 50
    ''' <summary>
    ''' Codes 70, 71, 44 and 45 describe a rectangular array of the inserted block: column and row
    ''' counts, then column and row spacing.
    ''' </summary>
    Public Const [GC_INSERT_列の数] As Short = 70
    Public Const [GC_INSERT_行の数] As Short = 71
    Public Const [GC_INSERT_列の間隔] As Short = 44
    Public Const [GC_INSERT_行の間隔] As Short = 45
    Public Const [GC_INSERT_ExDirX] As Short = 210
    Public Const [GC_INSERT_ExDirY] As Short = 220
    Public Const [GC_INSERT_ExDirZ] As Short = 230

    ''' <summary>
    ''' On POLYLINE, code 66 flags that VERTEX records follow. The polyline's own 10/20/30 only
    ''' holds the elevation, and the points come from the following VERTEX entities up to SEQEND.
    ''' </summary>
    Public Const [GC_POLYLINE_後続頂点フラグ] As Short = 66
    Public Const [GC_POLYLINE_頂点X] As Short = 10
    Public Const [GC_POLYLINE_頂点Y] As Short = 20
    Public Const [GC_POLYLINE_頂点Z] As Short = 30
    Public Const [GC_POLYLINE_厚さ] As Short = 39
    Public Const [GC_POLYLINE_フラグ] As Short = 70
    Public Const [GC_POLYLINE_開始幅] As Short = 40
    Public Const [GC_POLYLINE_終了幅] As Short = 41
    Public Const [GC_POLYLINE_多角形メッシュM数] As Short = 71
    Public Const [GC_POLYLINE_多角形メッシュN数] As Short = 72
    Public Const [GC_POLYLINE_円滑サーフェースM数] As Short = 73
    Public Const [GC_POLYLINE_円滑サーフェースN数] As Short = 74
    Public Const [GC_POLYLINE_曲線曲面タイプ] As Short = 75

    ''' <summary>
    ''' LWPOLYLINE keeps all vertices in one record. Codes 10, 20, 40, 41 and 42 repeat once per
    ''' vertex, in the count given by code 90. The Nth vertex's X is GetData(10, N), and its Y is
    ''' GetData(20, N).
    ''' </summary>
    Public Const [GC_LWPOLYLINE_頂点数] As Short = 90
    Public Const [GC_LWPOLYLINE_フラグ] As Short = 70
    Public Const [GC_LWPOLYLINE_一定幅] As Short = 43
    Public Const [GC_LWPOLYLINE_高度] As Short = 38
    Public Const [GC_LWPOLYLINE_厚さ] As Short = 39
    Public Const [GC_LWPOLYLINE_頂点X] As Short = 10
    Public Const [GC_LWPOLYLINE_頂点Y] As Short = 20
    Public Const [GC_LWPOLYLINE_開始幅] As Short = 40
    Public Const [GC_LWPOLYLINE_終了幅] As Short = 41
    ''' <summary>
    ''' Code 42 is the bulge. For one segment, 0 means straight, and 1 means a semicircle: the
    ''' tangent of a quarter of the included angle, tan(180°/4) = 1.
    ''' </summary>
    Public Const [GC_LWPOLYLINE_ふくらみ] As Short = 42

    ''' <summary>
    ''' SPLINE repeats knot values (40), weights (41), control points (10/20/30) and fit points
    ''' (11/21/31). Their counts come from codes 72, 73 and 74, and each repetition is read by
    ''' index.
    ''' </summary>
    Public Const [GC_SPLINE_ビットフラグ] As Short = 70
    Public Const [GC_SPLINE_スプラインの次元] As Short = 71
    Public Const [GC_SPLINE_ノットの数] As Short = 72
    Public Const [GC_SPLINE_制御点の数] As Short = 73
    Public Const [GC_SPLINE_フィットの数] As Short = 74
    Public Const [GC_SPLINE_ノット許容差] As Short = 42
    Public Const [GC_SPLINE_制御点許容差] As Short = 43
    Public Const [GC_SPLINE_フィット許容差] As Short = 44
    Public Const [GC_SPLINE_開始接線X] As Short = 12
    Public Const [GC_SPLINE_開始接線Y] As Short = 22
    Public Const [GC_SPLINE_開始接線Z] As Short = 32
    Public Const [GC_SPLINE_終了接線X] As Short = 13
    Public Const [GC_SPLINE_終了接線Y] As Short = 23
    Public Const [GC_SPLINE_終了接線Z] As Short = 33
    ''' <summary>
    ''' Code 40 here is a repeated knot value, not a single radius or height as it is in other
    ''' entity groups.
    ''' </summary>
    Public Const [GC_SPLINE_ノットの値] As Short = 40
    Public Const [GC_SPLINE_重み] As Short = 41
    Public Const [GC_SPLINE_制御点X] As Short = 10
    Public Const [GC_SPLINE_制御点Y] As Short = 20
    Public Const [GC_SPLINE_制御点Z] As Short = 30
    Public Const [GC_SPLINE_フィット点X] As Short = 11
    Public Const [GC_SPLINE_フィット点Y] As Short = 21
    Public Const [GC_SPLINE_フィット点Z] As Short = 31

    Public Const [GC_VERTEX_頂点X] As Short = 10
    Public Const [GC_VERTEX_頂点Y] As Short = 20
    Public Const [GC_VERTEX_頂点Z] As Short = 30
    Public Const [GC_VERTEX_開始幅] As Short = 40
    Public Const [GC_VERTEX_終了幅] As Short = 41
    Public Const [GC_VERTEX_ふくらみ] As Short = 42
    Public Const [GC_VERTEX_フラグ] As Short = 70
    Public Const [GC_VERTEX_フィットカーブ接線方向] As Short = 50
    ''' <summary>
    ''' Codes 71 to 74 on a VERTEX hold the vertex indices of a polyface mesh face.
    ''' </summary>
    Public Const [GC_VERTEX_ポリメッシュ頂点番号1] As Short = 71
    Public Const [GC_VERTEX_ポリメッシュ頂点番号2] As Short = 72
    Public Const [GC_VERTEX_ポリメッシュ頂点番号3] As Short = 73
    Public Const [GC_VERTEX_ポリメッシュ頂点番号4] As Short = 74

    Public Const [GC_TEXT_厚さ] As Short = 39
    Public Const [GC_TEXT_始点X] As Short = 10
    Public Const [GC_TEXT_始点Y] As Short = 20
    Public Const [GC_TEXT_始点Z] As Short = 30
    Public Const [GC_TEXT_文字列高さ] As Short = 40
    ''' <summary>
    ''' Code 1 carries the text string itself. In other groups the same code carries a different
    ''' string, such as a file name or a path.
    ''' </summary>
    Public Const [GC_TEXT_文字列] As Short = 1
    Public Const [GC_TEXT_回転角度] As Short = 50
    Public Const [GC_TEXT_相対X尺度] As Short = 41
    Public Const [GC_TEXT_傾斜角度] As Short = 51
    Public Const [GC_TEXT_スタイル名] As Short = 7
    Public Const [GC_TEXT_作成フラグ] As Short = 71
    ''' <summary>
    ''' Codes 72 and 73 choose the justification. When either is nonzero, DXF aligns the text on the
    ''' point in 11/21/31 rather than on 10/20/30.
    ''' </summary>
    Public Const [GC_TEXT_水平方向の位置] As Short = 72
    Public Const [GC_TEXT_位置の点X] As Short = 11
    Public Const [GC_TEXT_位置の点Y] As Short = 21
    Public Const [GC_TEXT_位置の点Z] As Short = 31
    Public Const [GC_TEXT_垂直方向の位置] As Short = 73

    Public Const [GC_MTEXT_挿入点X] As Short = 10
    Public Const [GC_MTEXT_挿入点Y] As Short = 20
    Public Const [GC_MTEXT_挿入点Z] As Short = 30
    Public Const [GC_MTEXT_文字列高さ] As Short = 40
    Public Const [GC_MTEXT_参照矩形の幅] As Short = 41
    Public Const [GC_MTEXT_アタッチされる点] As Short = 71
    Public Const [GC_MTEXT_描画方向] As Short = 72
    ''' <summary>
    ''' Long MTEXT content is split into chunks. Code 3 chunks come first and the final chunk comes
    ''' under code 1, so the full text is every code 3 value, in order, followed by the code 1
    ''' value.
    ''' </summary>
    Public Const [GC_MTEXT_最後の文字列] As Short = 1
    Public Const [GC_MTEXT_文字列] As Short = 3
    Public Const [GC_MTEXT_スタイル名] As Short = 7
    Public Const [GC_MTEXT_底辺方向ベクトルX] As Short = 11
    Public Const [GC_MTEXT_底辺方向ベクトルY] As Short = 21
    Public Const [GC_MTEXT_底辺方向ベクトルZ] As Short = 31
    Public Const [GC_MTEXT_回転角度] As Short = 50
    Public Const [GC_MTEXT_行間隔の尺度] As Short = 44

    Public Const [GC_OLE2FRAME_OLEバージョン] As Short = 70
    Public Const [GC_OLE2FRAME_ソースアプリケーション] As Short = 3
    Public Const [GC_OLE2FRAME_左上X] As Short = 10
    Public Const [GC_OLE2FRAME_左上Y] As Short = 20
    Public Const [GC_OLE2FRAME_左上Z] As Short = 30
    Public Const [GC_OLE2FRAME_右下X] As Short = 11
    Public Const [GC_OLE2FRAME_右下Y] As Short = 21
    Public Const [GC_OLE2FRAME_右下Z] As Short = 31
    Public Const [GC_OLE2FRAME_OLEオブジェクトタイプ] As Short = 71
    Public Const [GC_OLE2FRAME_タイルモード] As Short = 72
    Public Const [GC_OLE2FRAME_バイナリデータ長] As Short = 90
    ''' <summary>
    ''' Code 310 carries binary data as hexadecimal text. It can repeat, and the chunks are joined
    ''' in order; code 90 gives the total length in bytes.
    ''' </summary>
    Public Const [GC_OLE2FRAME_バイナリデータ] As Short = 310
    Public Const [GC_OLE2FRAME_OLEデータ終了] As Short = 1

    Public Const [GC_IMAGE_クラスバージョン] As Short = 90
    Public Const [GC_IMAGE_挿入点X] As Short = 10
    Public Const [GC_IMAGE_挿入点Y] As Short = 20
    Public Const [GC_IMAGE_挿入点Z] As Short = 30
    Public Const [GC_IMAGE_UベクトルX] As Short = 11
    Public Const [GC_IMAGE_UベクトルY] As Short = 21
    Public Const [GC_IMAGE_UベクトルZ] As Short = 31
    Public Const [GC_IMAGE_VベクトルX] As Short = 12
    Public Const [GC_IMAGE_VベクトルY] As Short = 22
    Public Const [GC_IMAGE_VベクトルZ] As Short = 32
    ''' <summary>
    ''' Codes 13 and 23 hold the image size in pixels along U and V. Their pairing is X/Y, not a
    ''' point triple with a 33.
    ''' </summary>
    Public Const [GC_IMAGE_イメージサイズU方向] As Short = 13
    Public Const [GC_IMAGE_イメージサイズV方向] As Short = 23
    ''' <summary>
    ''' Codes 340 and 360 link the image entity to its IMAGEDEF object and its reactor object by
    ''' handle. Those handles come from code 5 of the referenced objects in the OBJECTS section.
    ''' </summary>
    Public Const [GC_IMAGE_イメージ定義のハンドル番号] As Short = 340
    Public Const [GC_IMAGE_表示プロパティ] As Short = 70
    Public Const [GC_IMAGE_クリッピング状態] As Short = 280
    Public Const [GC_IMAGE_明るさ] As Short = 281
    Public Const [GC_IMAGE_コントラスト] As Short = 282
    Public Const [GC_IMAGE_ぼかし] As Short = 283
    Public Const [GC_IMAGE_イメージ定義リアクタのハンドル番号] As Short = 360
    Public Const [GC_IMAGE_クリッピング境界タイプ] As Short = 71
    Public Const [GC_IMAGE_後続クリッピング境界頂点数] As Short = 91
    ''' <summary>
    ''' Codes 14 and 24 repeat once per clip boundary vertex, in the number given by code 91.
    ''' </summary>
    Public Const [GC_IMAGE_クリップ境界の頂点X] As Short = 14
    Public Const [GC_IMAGE_クリップ境界の頂点Y] As Short = 24

    Public Const [GC_OBJECTS_オブジェクトタイプ] As Short = 0
    ''' <summary>
    ''' All four application group delimiters share code 102. Start and end are distinguished only
    ''' by the string value, which begins with "{" to open and is "}" to close, so the code alone
    ''' cannot tell them apart.
    ''' </summary>
    Public Const [GC_OBJECTS_定義アプリケーショングループの開始] As Short = 102
    Public Const [GC_OBJECTS_定義アプリケーショングループの終了] As Short = 102
    Public Const [GC_OBJECTS_不変リアクタグループの開始] As Short = 102
    ''' <summary>
    ''' Code 330 appears under two constant names with the same value, once for the soft pointer in
    ''' the reactor group and once for the owner handle. Use subIndex to tell their occurrences
    ''' apart.
    ''' </summary>
    Public Const [GC_OBJECTS_ソフトポインタハンドル番号] As Short = 330
    Public Const [GC_OBJECTS_不変リアクタグループの終了] As Short = 102
    Public Const [GC_OBJECTS_拡張ディクショナリグループの開始] As Short = 102
    Public Const [GC_OBJECTS_ハードオーナーハンドル番号] As Short = 360
    Public Const [GC_OBJECTS_拡張ディクショナリグループの終了] As Short = 102
    Public Const [GC_OBJECTS_オーナーハンドル] As Short = 330
    Public Const [GC_OBJECTS_クラスバージョン] As Short = 90

    Public Const [GC_IMAGEDEF_フレームフラグ] As Short = 70
    Public Const [GC_IMAGEDEF_品質] As Short = 71
    Public Const [GC_IMAGEDEF_単位] As Short = 72
    Public Const [GC_IMAGEDEF_ファイル名] As Short = 1
    Public Const [GC_IMAGEDEF_イメージサイズU方向] As Short = 10
    Public Const [GC_IMAGEDEF_イメージサイズV方向] As Short = 20
    Public Const [GC_IMAGEDEF_画素サイズのU値] As Short = 11
    Public Const [GC_IMAGEDEF_画素サイズのV値] As Short = 21
    Public Const [GC_IMAGEDEF_フラグ] As Short = 280
    Public Const [GC_IMAGEDEF_ユニット] As Short = 281

    ''' <summary>
    ''' The class version for the image definition reactor uses code 90, as in the other OBJECTS
    ''' groups.
    ''' </summary>
    Public Const [GC_IMAGEDEF_REACTOR_クラスバージョン] As Short = 90

    Public Const [GC_ELLIPSE_中心X] As Short = 10
    Public Const [GC_ELLIPSE_中心Y] As Short = 20
    Public Const [GC_ELLIPSE_中心Z] As Short = 30
    Public Const [GC_ELLIPSE_長軸の一方の端点X] As Short = 11
    Public Const [GC_ELLIPSE_長軸の一方の端点Y] As Short = 21
    Public Const [GC_ELLIPSE_長軸の一方の端点Z] As Short = 31
    Public Const [GC_ELLIPSE_突出方向X] As Short = 210
    Public Const [GC_ELLIPSE_突出方向Y] As Short = 220
    Public Const [GC_ELLIPSE_突出方向Z] As Short = 230
    ''' <summary>
    ''' Code 40 is the ratio of the minor axis to the major axis, so 0.5 gives an ellipse half as
    ''' wide as long. Codes 41 and 42 are start and end parameters in radians; 0 and 2π give a full
    ''' ellipse.
    ''' </summary>
    Public Const [GC_ELLIPSE_短軸の長さ比率] As Short = 40
    Public Const [GC_ELLIPSE_開始角度] As Short = 41
    Public Const [GC_ELLIPSE_終了角度] As Short = 42

End Class


''' <summary>
''' DXF用データ値ユニットクラス
''' </summary>
Public Class DirectDXFItemValue

    ''' <summary>
    ''' One group code / value pair. The value is always kept as text, so numbers must be parsed by
    ''' the caller, and both fields are public and can be changed after creation.
    ''' </summary>
    Public GroupCode As Short = 0
    Public Data As String = ""

    Public Sub New(ByVal groupCode As Short, ByVal data As String)
        Me.GroupCode = groupCode
        Me.Data = data
    End Sub

    ''' <summary>
    ''' Debug form of the pair. Group code 8 with data "0" prints as 8:"0".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return GroupCode.ToString & ":""" & Me.Data & """"
    End Function

End Class

''' <summary>
''' DXF用データ値コレクションクラス
''' </summary>
Public Class DirectDXFItemValueCollection : Inherits List(Of DirectDXFItemValue)

    ''' <summary>
    ''' Overload of List.Add that builds the pair from a code and its text and appends it at the
    ''' end, so the insertion order is the order in which values were written or read.
    ''' </summary>
    Public Sub Add(ByVal groupCode As Short, ByVal data As String)
        MyBase.Add(New DirectDXFItemValue(groupCode, data))
    End Sub

    ''' <summary>
    ''' Appends copies of the source's pairs whose group code this collection does not yet hold. The
    ''' check runs against this collection as it grows, so only the first source pair with a new
    ''' code is copied. If this collection holds {8} and the source holds {8, 10, 10}, one pair with
    ''' code 10 is added and the second 10 is skipped.
    ''' </summary>
    Public Sub AddOfNonGroupCode(ByVal collection As DirectDXFItemValueCollection)
        For Each v As DirectDXFItemValue In collection
            If (IsGroupCode(v.GroupCode) = False) Then
                ' The pair is rebuilt through Add, so this collection gets its own
                ' DirectDXFItemValue. Later changes through SetData here leave the source's object
                ' as it is.
                Me.Add(v.GroupCode, v.Data)
            End If
        Next v
    End Sub

    ''' <summary>
    ''' Returns the text of the subIndex-th pair carrying groupCode, counting from 0 in list order.
    ''' For codes 10, 20, 10, 20 with data "1", "2", "3", "4", GetData(10, 1) skips the first 10 and
    ''' returns "3". When there is no such occurrence the result is "", the same as a pair whose
    ''' data is empty.
    ''' </summary>
    Public Function GetData(ByVal groupCode As Short, Optional ByVal subIndex As Integer = 0) As String

        Dim result As String = ""

        For Each itm As DirectDXFItemValue In Me
            If (itm.GroupCode = groupCode) Then
                If (subIndex = 0) Then
                    result = itm.Data
                    Exit For
                Else
                    ' Only matching pairs count down the index. Pairs with other codes are passed
                    ' over without changing it, so the index stays relative to this group code
                    ' alone.
                    subIndex -= 1
                End If
            End If
        Next itm

        Return result

    End Function

    ''' <summary>
    ''' Overwrites the text of the subIndex-th pair with groupCode, counted the same way as in
    ''' GetData. When no such pair exists nothing happens; no pair is added. Omitting data sets the
    ''' value to "".
    ''' </summary>
    Public Sub SetData(ByVal groupCode As Short, Optional ByVal subIndex As Integer = 0, Optional ByVal data As String = "")

        For Each itm As DirectDXFItemValue In Me
            If (itm.GroupCode = groupCode) Then
                If (subIndex = 0) Then
                    ' Assigns onto the stored DirectDXFItemValue object, so every holder of a
                    ' reference to that pair sees the change.
                    itm.Data = data
                    Exit For
                Else
                    subIndex -= 1
                End If
            End If
        Next itm

    End Sub

    ''' <summary>
    ''' True when at least one pair has the code. It counts every match via GetGroupCodeCount
    ''' instead of stopping at the first, so each call scans the whole list.
    ''' </summary>
    Public Function IsGroupCode(ByVal groupCode As Short) As Boolean
        Return (GetGroupCodeCount(groupCode) <> 0)
    End Function

    ''' <summary>
    ''' Number of pairs carrying groupCode, such as the number of vertices in a record whose code 10
    ''' repeats. Returns 0 for an empty collection or an absent code.
    ''' </summary>
    Public Function GetGroupCodeCount(ByVal groupCode As Short) As Integer

        Dim result As Integer = 0

        For Each itm As DirectDXFItemValue In Me
            If (itm.GroupCode = groupCode) Then result += 1
        Next itm

        Return result

    End Function

End Class

''' <summary>
''' DXF用項目クラス
''' </summary>
Public Class DirectDXFItem

    Private _name As String = ""
    ''' <summary>
    ''' Each item creates its own value collection once. The Values property only returns it and
    ''' never replaces it, but its contents can be changed freely.
    ''' </summary>
    Private _values As New DirectDXFItemValueCollection

    Public Sub New(ByVal name As String)
        ' Goes through the Name property rather than the field; the setter does no checking, so
        ' any string, including Nothing, is kept.
        Me.Name = name
    End Sub

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only only in the sense that the collection reference cannot be swapped. Callers add,
    ''' change and remove pairs through it directly.
    ''' </summary>
    Public ReadOnly Property Values() As DirectDXFItemValueCollection
        Get
            Return _values
        End Get
    End Property

End Class


''' <summary>
''' Marked Serializable, so its public fields can be stored or copied by .NET serialization. Color
''' and DashStyle are serializable types.
''' </summary>
<Serializable()> _
Public Class DirectDXFLayerDatas

    ''' <summary>
    ''' Defaults to a solid line until a layer's line type is mapped to a dash style.
    ''' </summary>
    Public LineStyle As DashStyle = DashStyle.Solid
    ''' <summary>
    ''' Color.Empty marks that no color has been assigned yet, which is distinct from black.
    ''' </summary>
    Public Color As Color = Color.Empty
    ''' <summary>
    ''' Layer name as it appears in DXF data. It starts empty until set.
    ''' </summary>
    Public DXFName As String = ""
    Public ShapeStatus As Boolean = False

End Class
