' Holds the program's shared data model: value structures for wires, antenna elements, antennas,
' parsed cards and tokens, patterns and sweeps, plus module-wide constants and state that other
' code reads directly. Wire keeps single-precision endpoints, while GWire wraps each coordinate in
' a wirefield that holds a token id next to a double value. Yagi holds one antenna with an Elem
' array of AElement, and MyArray holds ArrayEl entries that each wrap a Yagi. Because these are
' structures, assigning one copies its scalar fields, but any arrays inside are shared by
' reference. MyOptions should be filled before a Yagi is constructed, since the constructor reads
' its default segment count.
Imports System.Math

Module Globals

    Public Const PI As Double = 3.1415926535897931

    Structure Wire

        Public X1 As Single
        Public Y1 As Single
        Public Z1 As Single

        Public X2 As Single
        Public Y2 As Single
        Public Z2 As Single


        ''' <summary>
        ''' Stores both endpoints exactly as given, with no ordering or length check, so a
        ''' zero-length wire (both ends equal) is accepted.
        ''' </summary>
        Public Sub New(ByVal xCoord1 As Single, _
        ByVal yCoord1 As Single, _
        ByVal zCoord1 As Single, _
        ByVal xCoord2 As Single, _
        ByVal yCoord2 As Single, _
        ByVal zCoord2 As Single)
            Me.X1 = xCoord1
            Me.Y1 = yCoord1
            Me.Z1 = zCoord1
            Me.X2 = xCoord2
            Me.Y2 = yCoord2
            Me.Z2 = zCoord2
        End Sub

        ''' <summary>
        ''' Lists the first endpoint and then the second, separated by commas, with a trailing
        ''' space: a wire from (0,0,0) to (0,0,1.5) gives "0, 0, 0, 0, 0, 1.5 ". String.Format uses
        ''' the current culture's number formatting, so the decimal mark follows the machine
        ''' settings.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0}, {1}, {2}, {3}, {4}, {5} ", _
                                   X1, _
                                   Y1, _
                                   Z1, _
                                   X2, _
                                   Y2, _
                                   Z2)
        End Function

    End Structure

    ''' <summary>
    ''' A Yagi declared without New has Elem and Details set to Nothing, because a structure default
    ''' does not run the constructor below, so indexing them fails until it is called.
    ''' </summary>
    Structure Yagi
        Public RefX As Double
        Public RefY As Double
        Public RefZ As Double

        Public Elem() As AElement
        Public Noel As Integer
        Public FREQ As Single
        Public Title As String
        Public LASTSAV As String
        Public Source As String
        Public GAINDB As Single
        Public FBRDB As Single
        Public REALZ As Single
        Public IMAGZ As Single
        Public Comments As String
        Public MYFILENAME As String
        Public TotNumSegs As Integer
        Public LastEltype As String
        Public EFF As Single
        Public MATCHT As String
        Public MLENGTH As Single
        Public MSPACE As Single
        Public MDIAM As Single
        Public MCAP As Single
        Public MCAP2 As Single
        Public BOOMDIAM As Single
        Public BCF As Single
        Public ZREQ As Single
        Public SEFDIAM As Single
        Public ZO As Single
        Public AP12 As Single
        Public XIN As Single
        Public NumDetails As Integer
        Public Details() As String


        ''' <summary>
        ''' Resets every field to a fixed default and gives element 0 a starting shape. Elem is
        ''' allocated with upper bound Maxels, so 51 slots (0 to 50) exist, but only slot 0 is set
        ''' and the rest stay zeroed AElement values.
        ''' </summary>
        Public Sub New(ByVal Yagin As Yagi)
            Me.Elem = New AElement(Maxels) {}
            Me.Noel = 1
            Me.FREQ = 299.79
            Me.Title = "NONE"
            Me.LASTSAV = "NEVER"
            Me.Source = "NONE"
            Me.GAINDB = 0.0
            Me.FBRDB = 0.0
            Me.REALZ = 0.0
            Me.IMAGZ = 0.0
            Me.Comments = "NONE"
            Me.MYFILENAME = "NONE"

            ' Read from the global options at construction time. If MyOptions has not been loaded
            ' yet this is 0, and later option changes do not update Yagis that already exist.
            Me.TotNumSegs = MyOptions.DefESegsOpt

            Me.LastEltype = "NONE"
            Me.EFF = 100.0
            Me.MATCHT = "DIRECT"
            Me.MLENGTH = 0.0
            Me.MSPACE = 0.0
            Me.MDIAM = 0.0
            Me.MCAP = 0.0
            Me.MCAP2 = 0.0
            Me.BOOMDIAM = 0.0
            Me.BCF = 0.0
            Me.ZREQ = 50.0
            Me.SEFDIAM = 0.0
            Me.ZO = 0.0
            Me.AP12 = 0.0
            Me.XIN = 0.0

            Me.Elem(0).ELength = 0.5
            Me.Elem(0).EDiam = 0.001
            Me.Elem(0).EPosn = 0.0
            Me.Elem(0).EType = 0
            Me.Elem(0).EMaterial = 0
            ' Uses the same default as TotNumSegs, so a new design with one element starts with
            ' matching counts.
            Me.Elem(0).ESegs = MyOptions.DefESegsOpt
            Me.Elem(0).Edrv = 1
            Me.Elem(0).P1 = 0.0
            Me.Elem(0).P2 = 0.0

            ' Details stays Nothing here, and NumDetails = 0 records that no entries exist yet.
            Me.NumDetails = 0
        End Sub

    End Structure

    Structure Card
        Public CardImage As String
        Public NumFields As Integer
        Public Fields() As CardField
        ''' <summary>
        ''' Allocates exactly numf fields with indices 0 to numf - 1: numf = 3 gives Fields(0) to
        ''' Fields(2), and numf = 0 gives an empty array rather than Nothing.
        ''' </summary>
        Public Sub New(ByVal numf As Integer)
            Me.CardImage = ""
            Me.NumFields = numf
            Me.Fields = New CardField(numf - 1) {}
        End Sub
    End Structure

    ''' <summary>
    ''' Keeps coordinates, tag, segment count and radius in double precision, each paired with a
    ''' token id.
    ''' </summary>
    Structure GWire
        Public tag As wirefield
        Public Segs As wirefield
        Public X1 As wirefield
        Public Y1 As wirefield
        Public Z1 As wirefield
        Public X2 As wirefield
        Public Y2 As wirefield
        Public Z2 As wirefield
        Public Rad As wirefield
        Public Cond As Double

        ''' <summary>
        ''' Sets only the six coordinate values. Their Tokid fields, and tag, Segs, Rad and Cond,
        ''' stay at zero until assigned.
        ''' </summary>
        Public Sub New(ByVal xCoord1 As Double, _
        ByVal yCoord1 As Double, _
        ByVal zCoord1 As Double, _
        ByVal xCoord2 As Double, _
        ByVal yCoord2 As Double, _
        ByVal zCoord2 As Double)

            Me.X1.Value = xCoord1
            Me.Y1.Value = yCoord1
            Me.Z1.Value = zCoord1
            Me.X2.Value = xCoord2
            Me.Y2.Value = yCoord2
            Me.Z2.Value = zCoord2
        End Sub

        ''' <summary>
        ''' Uses the same layout as Wire.ToString and prints only the coordinate values, not their
        ''' token ids.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("{0}, {1}, {2}, {3}, {4}, {5} ", X1.Value, Y1.Value, Z1.Value, X2.Value, Y2.Value, Z2.Value)
        End Function

    End Structure

    Structure AntID
        Public ArrayID As Integer
        Public EleID As Integer
        Public WireID As Integer

        Public Sub New(ByVal AID As Integer, ByVal EID As Integer, ByVal WID As Integer)

            Me.ArrayID = AID
            Me.EleID = EID
            Me.WireID = WID
        End Sub
    End Structure

    Structure ElementVars
        Public ElenV As Boolean
        Public EPosnV As Boolean
        Public P1V As Boolean
        Public P2V As Boolean
        ''' <summary>
        ''' Sets ElenV, EPosnV, P1V and P2V to one value, so SetEV(False) clears every flag.
        ''' </summary>
        Sub SetEV(ByVal NVal As Boolean)
            Me.ElenV = NVal
            Me.EPosnV = NVal
            Me.P1V = NVal
            Me.P2V = NVal
        End Sub
        ''' <summary>
        ''' Sets each flag separately, in the order ElenV, EPosnV, P1V, P2V.
        ''' </summary>
        Sub SetEV(ByVal LVal As Boolean, ByVal SVal As Boolean, ByVal P1Val As Boolean, ByVal P2Val As Boolean)
            Me.ElenV = LVal
            Me.EPosnV = SVal
            Me.P1V = P1Val
            Me.P2V = P2Val
        End Sub
    End Structure

    Structure AElement
        Public ELength As Single
        Public EPosn As Single
        Public EDiam As Single
        Public EMaterial As Integer
        Public EType As Integer
        Public ESegs As Integer
        Public Edrv As Integer
        Public P1 As Single
        Public P2 As Single
    End Structure

    ''' <summary>
    ''' A default ArrayEl holds a Yagi whose arrays are Nothing, because structure defaults skip the
    ''' Yagi constructor.
    ''' </summary>
    Structure ArrayEl
        Public NumYagis As Integer
        Public AYagi As Yagi
    End Structure

    Structure CardField
        Public FieldType As Integer
        Public TokNum As Integer
    End Structure

    Structure EH
        Public H As Single
        Public E As Single
    End Structure

    ''' <summary>
    ''' Each Num count pairs with the array after it. The arrays start as Nothing and the counts at
    ''' 0, so each array must be allocated before it is filled.
    ''' </summary>
    Structure ElementDescription
        Public ElementIndex As Integer
        Public ElementDet As PNameDef
        Public NumOptParams As Integer
        Public Param() As PNameDef  'For passed parameter
        Public NumWires As Integer
        Public Wires() As GWire 'For element description
        'For element options
        Public NumControlCards As Integer
        Public ControlCard() As Card
        Public NumSymbols As Integer
        Public Symbols() As Token
        Public NumLossCards As Integer
        Public LossCard() As Card
    End Structure

    Structure ElementLibrary
        Public NumElementCells As Integer
        Public ElementCell() As ElementDescription
    End Structure

    Structure FRange
        Public FFROM As Single
        Public FTO As Single
        Public NSteps As Integer
        Public SSize As Single
    End Structure

    Structure GenericInfo
        Public Beamwidth As Single
        Public MaxGain As Single
        Public MGPoint As Integer
        Public MaxSL As Single
        Public NSL As Integer
        Public SLR As Single
        Public Freq As Single
        Public G As Single
        Public FB As Single
        Public ZR As Single
        Public ZI As Single

    End Structure

    Structure PNameDef
        Public Name As String
        Public DefVal As Double
    End Structure

    Structure PRange
        Public NSteps As Integer
        Public SSize As Single
    End Structure

    Structure Pattern
        Public E As Plane
        Public H As Plane
    End Structure

    Structure Plane
        Public PatterndB As Single()
        Public Beamwidth As Single
        Public MaxGain As Single
        Public MGPoint As Integer
        Public MaxSL As Single
        Public NSL As Integer
        Public SLR As Single
        Public Freq As Single
        Public Range As PRange
    End Structure

    Structure SStruct
        Public G As Single
        Public FB As Single
        Public ZR As Single
        Public ZI As Single
        Public EF As Single
        Public VS As Single
    End Structure

    Structure Sweep
        Public SweepData() As SStruct
        Public Range As FRange
    End Structure

    Structure Token
        Public LitString As String
        Public TokType As Integer
        Public FuncString As String
        Public Value As Double
    End Structure

    Structure WireArray
        Public NumWires As Integer
        Public Wires() As GWire
        Public Driven As Integer
        Public FreqM As Double
        Public NumSegs As Integer
        Public NumLoads As Integer
    End Structure

    Structure WireEdges
        Public El As Single 'left edge
        Public Eh As Single ' Right edge
        Public Ew As Single ' wire radius
    End Structure

    Structure YCOptions
        Public gainopt As Integer '1=gain included
        Public boomopt As Integer '1=boom included
        Public ScaleOpt As Integer 'scale selection
        Public Dims As Integer ' dimension display
        Public nosweep As Integer
        Public nooverall As Integer
        Public nopattern As Integer
        Public AutoQD As Boolean
        Public EKCheck As Boolean
        Public DefESegsOpt As Integer
        Public NecTOOpt As Integer
        Public NecType As Integer
        Public GraphStyleOpt As Integer
        Public Graph3dB As Boolean
        Public SLFloor As Integer
        Public CustBCF As Single
    End Structure

    Structure myrect
        Public Top As Integer
        Public Left As Integer
        Public Height As Integer
        Public Width As Integer
    End Structure

    ''' <summary>
    ''' Tokid is 0 both in a default value and after the GWire coordinate constructor.
    ''' </summary>
    Structure wirefield
        Public Tokid As Integer
        Public Value As Double
    End Structure

    ''' <summary>
    ''' Upper bound for Yagi.Elem, so that array holds Maxels + 1 = 51 elements.
    ''' </summary>
    Public Const Maxels As Integer = 50

    Public Loading As Boolean = False

    Public mydecimal As String
    Public myminus As String
    Public myseparator As String
    Public myplus As String
    Public bandedges(,) As Double

    ''' <summary>
    ''' SoL is a constant, so using it before its declaration is allowed. CurFreq starts equal to it
    ''' and is a Double, while Yagi.FREQ is a Single.
    ''' </summary>
    Public CurFreq As Double = SoL


    ''' <summary>
    ''' ETypeMax is not a constant, so ETypeTypes is sized once from its starting value of 6
    ''' (indices 0 to 5). Changing ETypeMax later does not resize the array.
    ''' </summary>
    Public ETypeMax As Integer = 6
    Public ETypeTypes(ETypeMax - 1) As String
    Public Const EMaterialMax As Integer = 11
    ''' <summary>
    ''' Upper bound EMaterialMax - 1 gives 11 entries, indices 0 to 10.
    ''' </summary>
    Public EMaterialTypes(EMaterialMax - 1) As String

    Public Const minEsegs As Integer = 4
    Public Const maxEsegs As Integer = 124
    Public Const maxseg As Integer = 200000
    Public Const maxwires As Integer = 10000

    ''' <summary>
    ''' dBd is dBi less 2.15, so 9.15 dBi equals 7.00 dBd.
    ''' </summary>
    Public Const dBi2dBd As Single = 2.15

    Public CurSpHW As Integer = 21
    Public Const SoL As Double = 299.7925
    Public Const maxitr As Integer = 200

    Public P1Head As String = "NA"
    Public P2Head As String = "NA"

    Public Const maxElLib As Integer = 20
    Public Const maxSybs As Integer = 40
    Public Const maxGeom As Integer = 10
    Public Const maxCont As Integer = 10
    Public Const maxLosses As Integer = 10
    Public Const maxParams As Integer = 2


    ''' <summary>
    ''' These are module-level structure instances. Copying one into a local gives a separate copy
    ''' of its counts, but the arrays inside are still shared.
    ''' </summary>
    Public CurElemLibrary As ElementLibrary
    Public CurWireArray As WireArray

    ''' <summary>
    ''' Fields start at zero or False until options are loaded, and Yagi.New reads DefESegsOpt from
    ''' here.
    ''' </summary>
    Public MyOptions As YCOptions

    Public NumYagis As Integer = 1
    Public CurAElidx As Integer = 0

    ''' <summary>
    ''' Sized when the module starts, from NumYagis = 1, so it holds one entry (index 0). Later
    ''' changes to NumYagis do not resize it by themselves.
    ''' </summary>
    Public MyArray(NumYagis - 1) As ArrayEl

    ''' <summary>
    ''' Symbol types of the element library: LoadCurArray and CreateWireArray test 1 (integer) and 2
    ''' (real); 0 is a literal that is never evaluated.
    ''' </summary>
    Enum TokenType
        vsint = 1
        vsreal = 2
    End Enum

    ''' <summary>
    ''' Separate from TokenType despite the similar name. Token.TokType is a plain Integer field,
    ''' not of either enum type.
    ''' </summary>
    Enum TokType
        ToNumeric = 1
        ToLengthVal = 2
    End Enum

    ''' <summary>
    ''' NecType values whose output layout the parsers test by number.
    ''' </summary>
    Enum NecEngine
        MiniNEC3 = 2
    End Enum

End Module
