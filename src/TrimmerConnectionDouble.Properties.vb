Partial Public Class TrimmerConnectionDouble

    ' Each member reads and writes the joint property of the name in quotes.

    Public Property MainMemberName As String
        Get
            ' The getter looks the entry up by its key on every read and keeps no backing field,
            ' so the result is always whatever the joint property collection holds at that moment.
            ' The quoted key is the only link to the stored entry, so it must match that entry's
            ' name exactly.
            Return JointProperties("MainMember").Value
        End Get
        Set(value As String)
            ' The setter writes straight into the entry with no check or trimming, so an empty
            ' string or Nothing is stored as given. Any later read, here or elsewhere, sees the
            ' new value at once.
            JointProperties("MainMember").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property is named SecMember1Name but stores under "SecondaryMember1". The key, not the
    ''' property name, decides which stored entry is shared, so renaming the property is harmless
    ''' while changing the key points it at a different entry.
    ''' </summary>
    Public Property SecMember1Name As String
        Get
            Return JointProperties("SecondaryMember1").Value
        End Get
        Set(value As String)
            JointProperties("SecondaryMember1").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The second secondary member mirrors the first through its own key "SecondaryMember2". The
    ''' two never read each other, so setting one leaves the other unchanged.
    ''' </summary>
    Public Property SecMember2Name As String
        Get
            Return JointProperties("SecondaryMember2").Value
        End Get
        Set(value As String)
            JointProperties("SecondaryMember2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The value read is converted to Boolean on return. Under VB's conversion rules a number gives
    ''' False for 0 and True for anything else, and a string must read as a Boolean or the read
    ''' throws instead of returning False.
    ''' </summary>
    Public Property HotRolledExist As Boolean
        Get
            Return JointProperties("HotRolledExist").Value
        End Get
        Set(value As Boolean)
            JointProperties("HotRolledExist").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The first and second sides each keep their own flag here, and both keys carry a side suffix.
    ''' </summary>
    Public Property WCPExist1 As Boolean
        Get
            Return JointProperties("WCPExist1").Value
        End Get
        Set(value As Boolean)
            JointProperties("WCPExist1").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Pairs with WCPExist1. Nothing here keeps the two flags consistent with each other, so each
    ''' side's setting is stored and read alone.
    ''' </summary>
    Public Property WCPExist2 As Boolean
        Get
            Return JointProperties("WCPExist2").Value
        End Get
        Set(value As Boolean)
            JointProperties("WCPExist2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The first-side key is "SecEndSetout" with no "1", while its partner below uses
    ''' "SecEndSetout2". Adding a suffix to this key would read a different, possibly absent, entry.
    ''' </summary>
    Public Property SecEndSetout1 As String
        Get
            Return JointProperties("SecEndSetout").Value
        End Get
        Set(value As String)
            JointProperties("SecEndSetout").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Clearance1 reads the key "Clearance", and its second-side partner reads "Clearance2". The
    ''' value is stored as given, so zero or negative clearances are not rejected here.
    ''' </summary>
    Public Property Clearance1 As Double
        Get
            Return JointProperties("Clearance").Value
        End Get
        Set(value As Double)
            JointProperties("Clearance").Value = value
        End Set
    End Property

    ''' <summary>
    ''' EndDistance1 maps to the short key "EndDist", and EndDistance2 maps to "EndDist2". A search
    ''' for "EndDistance" in the stored entries would not find either.
    ''' </summary>
    Public Property EndDistance1 As Double
        Get
            Return JointProperties("EndDist").Value
        End Get
        Set(value As Double)
            JointProperties("EndDist").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The first-side countersunk-bolt flag has an unsuffixed key, while the second side uses
    ''' "UseCSKBoltSec2".
    ''' </summary>
    Public Property UseCSKBoltSec As Boolean
        Get
            Return JointProperties("UseCSKBoltSec").Value
        End Get
        Set(value As Boolean)
            JointProperties("UseCSKBoltSec").Value = value
        End Set
    End Property

    ''' <summary>
    ''' UseRCR has a single key and no second-side counterpart in this class, so one setting serves
    ''' the whole joint as far as this class stores it.
    ''' </summary>
    Public Property UseRCR As Boolean
        Get
            Return JointProperties("UseRCR").Value
        End Get
        Set(value As Boolean)
            JointProperties("UseRCR").Value = value
        End Set
    End Property

    ''' <summary>
    ''' BoltInvertMain1 is the only main-side inversion flag, while the secondary side has one per
    ''' member (Sec1 and Sec2).
    ''' </summary>
    Public Property BoltInvertMain1 As Boolean
        Get
            Return JointProperties("BoltInvertMain1").Value
        End Get
        Set(value As Boolean)
            JointProperties("BoltInvertMain1").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Partner of BoltInvertSec2. The two flags are independent entries, so inverting one side does
    ''' not invert the other.
    ''' </summary>
    Public Property BoltInvertSec1 As Boolean
        Get
            Return JointProperties("BoltInvertSec1").Value
        End Get
        Set(value As Boolean)
            JointProperties("BoltInvertSec1").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the second-side counterpart of SecEndSetout1, stored as free text with no check
    ''' against a fixed set of values.
    ''' </summary>
    Public Property SecEndSetout2 As String
        Get
            Return JointProperties("SecEndSetout2").Value
        End Get
        Set(value As String)
            JointProperties("SecEndSetout2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the second member's clearance apart from Clearance1. Copying one side's values to the
    ''' other has to set both properties.
    ''' </summary>
    Public Property Clearance2 As Double
        Get
            Return JointProperties("Clearance2").Value
        End Get
        Set(value As Double)
            JointProperties("Clearance2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The second-side end distance, keyed "EndDist2" in line with the first side's short
    ''' "EndDist".
    ''' </summary>
    Public Property EndDistance2 As Double
        Get
            Return JointProperties("EndDist2").Value
        End Get
        Set(value As Double)
            JointProperties("EndDist2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The second-side countersunk-bolt flag. Here the key carries a "2" while the first side's key
    ''' has no "1".
    ''' </summary>
    Public Property UseCSKBoltSec2 As Boolean
        Get
            Return JointProperties("UseCSKBoltSec2").Value
        End Get
        Set(value As Boolean)
            JointProperties("UseCSKBoltSec2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The second-side bolt inversion flag, kept apart from BoltInvertSec1.
    ''' </summary>
    Public Property BoltInvertSec2 As Boolean
        Get
            Return JointProperties("BoltInvertSec2").Value
        End Get
        Set(value As Boolean)
            JointProperties("BoltInvertSec2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The four HPlate values that follow (thickness, width, end distance, hole diameter) are plain
    ''' Doubles. Nothing here checks them against each other, so, for example, a hole diameter
    ''' larger than the width is stored as is.
    ''' </summary>
    Public Property HPlateThickness As Double
        Get
            Return JointProperties("HPlateThickness").Value
        End Get
        Set(value As Double)
            JointProperties("HPlateThickness").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given. A string held in the entry is parsed to Double on read, and text that is
    ''' not a number fails at that point.
    ''' </summary>
    Public Property HPlateWidth As Double
        Get
            Return JointProperties("HPlateWidth").Value
        End Get
        Set(value As Double)
            JointProperties("HPlateWidth").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Another HPlate dimension. It has no per-side variant, so one value applies to every use this
    ''' class serves.
    ''' </summary>
    Public Property HPlateEndDistance As Double
        Get
            Return JointProperties("HPlateEndDistance").Value
        End Get
        Set(value As Double)
            JointProperties("HPlateEndDistance").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The last of the HPlate group, read and written under the same key name.
    ''' </summary>
    Public Property HPlateHoleDia As Double
        Get
            Return JointProperties("HPlateHoleDia").Value
        End Get
        Set(value As Double)
            JointProperties("HPlateHoleDia").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The form direction is kept as free text rather than an enumeration, so any string, including
    ''' an empty one, passes through unchanged.
    ''' </summary>
    Public Property AutoFormDirection As String
        Get
            Return JointProperties("AutoFormDirection").Value
        End Get
        Set(value As String)
            JointProperties("AutoFormDirection").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This flag sits beside the cleat class and size below. This class does not make one depend on
    ''' the other, so both are stored whatever the flag says.
    ''' </summary>
    Public Property StandardCleat As Boolean
        Get
            Return JointProperties("StandardCleat").Value
        End Get
        Set(value As Boolean)
            JointProperties("StandardCleat").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The first-side cleat class. Its second-side partner is TrimmerCleatClass2, and the first key
    ''' has no "1" suffix.
    ''' </summary>
    Public Property TrimmerCleatClass As String
        Get
            Return JointProperties("TrimmerCleatClass").Value
        End Get
        Set(value As String)
            JointProperties("TrimmerCleatClass").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text, not a number, so a size is compared or looked up as a string by whatever
    ''' reads it.
    ''' </summary>
    Public Property TrimmerCleatSize As String
        Get
            Return JointProperties("TrimmerCleatSize").Value
        End Get
        Set(value As String)
            JointProperties("TrimmerCleatSize").Value = value
        End Set
    End Property

    ''' <summary>
    ''' SwapCleatSide has no second-side counterpart here, unlike SwapCleatOrient, which has
    ''' SwapCleatOrient2.
    ''' </summary>
    Public Property SwapCleatSide As Boolean
        Get
            Return JointProperties("SwapCleatSide").Value
        End Get
        Set(value As Boolean)
            JointProperties("SwapCleatSide").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This is the first-side orientation swap. It pairs with SwapCleatOrient2 and is independent
    ''' of SwapCleatSide.
    ''' </summary>
    Public Property SwapCleatOrient As Boolean
        Get
            Return JointProperties("SwapCleatOrient").Value
        End Get
        Set(value As Boolean)
            JointProperties("SwapCleatOrient").Value = value
        End Set
    End Property

    ''' <summary>
    ''' One fixing-bolt spacing is stored for the joint, with no per-side variant in this class.
    ''' </summary>
    Public Property FixingBoltCentres As Double
        Get
            Return JointProperties("FixingBoltCentres").Value
        End Get
        Set(value As Double)
            JointProperties("FixingBoltCentres").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The main member's back mark has a single key, while the secondary side has one per member
    ''' (BackMarkSecondary and BackMarkSecondary2).
    ''' </summary>
    Public Property BackMarkMain As Double
        Get
            Return JointProperties("BackMarkMain").Value
        End Get
        Set(value As Double)
            JointProperties("BackMarkMain").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The first secondary member's back mark. Its key has no "1", and the partner key is
    ''' "BackMarkSecondary2".
    ''' </summary>
    Public Property BackMarkSecondary As Double
        Get
            Return JointProperties("BackMarkSecondary").Value
        End Get
        Set(value As Double)
            JointProperties("BackMarkSecondary").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The top and bottom edge distances are separate entries, and nothing here checks that they
    ''' fit within any plate dimension.
    ''' </summary>
    Public Property EdgeDistanceTop As Double
        Get
            Return JointProperties("EdgeDistanceTop").Value
        End Get
        Set(value As Double)
            JointProperties("EdgeDistanceTop").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The counterpart of EdgeDistanceTop, stored as given, including zero.
    ''' </summary>
    Public Property EdgeDistanceBottom As Double
        Get
            Return JointProperties("EdgeDistanceBottom").Value
        End Get
        Set(value As Double)
            JointProperties("EdgeDistanceBottom").Value = value
        End Set
    End Property

    ''' <summary>
    ''' OffsetCleat has only one key, with no second-side counterpart in this class.
    ''' </summary>
    Public Property OffsetCleat As Double
        Get
            Return JointProperties("OffsetCleat").Value
        End Get
        Set(value As Double)
            JointProperties("OffsetCleat").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The second-side cleat class, the partner of TrimmerCleatClass.
    ''' </summary>
    Public Property TrimmerCleatClass2 As String
        Get
            Return JointProperties("TrimmerCleatClass2").Value
        End Get
        Set(value As String)
            JointProperties("TrimmerCleatClass2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The second-side cleat size, kept as text like the first side.
    ''' </summary>
    Public Property TrimmerCleatSize2 As String
        Get
            Return JointProperties("TrimmerCleatSize2").Value
        End Get
        Set(value As String)
            JointProperties("TrimmerCleatSize2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The second-side orientation swap. There is no matching SwapCleatSide2 in this class.
    ''' </summary>
    Public Property SwapCleatOrient2 As Boolean
        Get
            Return JointProperties("SwapCleatOrient2").Value
        End Get
        Set(value As Boolean)
            JointProperties("SwapCleatOrient2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The second secondary member's back mark, apart from BackMarkSecondary.
    ''' </summary>
    Public Property BackMarkSecondary2 As Double
        Get
            Return JointProperties("BackMarkSecondary2").Value
        End Get
        Set(value As Double)
            JointProperties("BackMarkSecondary2").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Five part groups in this class (CleatAlt, Cleat, FormedEnd, PackPlate, NSPackPlate) each
    ''' carry the same six fields: Material, Coating, Name, Commodity, ModelRole and Others. A field
    ''' added to one group must be added to each group that needs it, since nothing here links them.
    ''' </summary>
    Public Property CleatAltMaterial As String
        Get
            Return JointProperties("CleatAltMaterial").Value
        End Get
        Set(value As String)
            JointProperties("CleatAltMaterial").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The coating of the alternative cleat, separate from CleatCoating.
    ''' </summary>
    Public Property CleatAltCoating As String
        Get
            Return JointProperties("CleatAltCoating").Value
        End Get
        Set(value As String)
            JointProperties("CleatAltCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Stored under its own key, so it does not fall back to CleatName when empty.
    ''' </summary>
    Public Property CleatAltName As String
        Get
            Return JointProperties("CleatAltName").Value
        End Get
        Set(value As String)
            JointProperties("CleatAltName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The commodity text of the alternative cleat group.
    ''' </summary>
    Public Property CleatAltCommodity As String
        Get
            Return JointProperties("CleatAltCommodity").Value
        End Get
        Set(value As String)
            JointProperties("CleatAltCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The model role text of the alternative cleat group.
    ''' </summary>
    Public Property CleatAltModelRole As String
        Get
            Return JointProperties("CleatAltModelRole").Value
        End Get
        Set(value As String)
            JointProperties("CleatAltModelRole").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The catch-all text field of the alternative cleat group, stored as a plain string.
    ''' </summary>
    Public Property CleatAltOthers As String
        Get
            Return JointProperties("CleatAltOthers").Value
        End Get
        Set(value As String)
            JointProperties("CleatAltOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Only the cleat and the pack plate have prefix entries in this class. FormedEnd and
    ''' NSPackPlate have none.
    ''' </summary>
    Public Property CleatPrefix As String
        Get
            Return JointProperties("CleatPrefix").Value
        End Get
        Set(value As String)
            JointProperties("CleatPrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The pack-plate prefix is kept apart from the six PackPlate fields and from CleatPrefix.
    ''' </summary>
    Public Property PackPlatePrefix As String
        Get
            Return JointProperties("PackPlatePrefix").Value
        End Get
        Set(value As String)
            JointProperties("PackPlatePrefix").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This begins the main cleat's six-field group, parallel to the CleatAlt fields above.
    ''' </summary>
    Public Property CleatMaterial As String
        Get
            Return JointProperties("CleatMaterial").Value
        End Get
        Set(value As String)
            JointProperties("CleatMaterial").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The main cleat's coating, independent of CleatAltCoating.
    ''' </summary>
    Public Property CleatCoating As String
        Get
            Return JointProperties("CleatCoating").Value
        End Get
        Set(value As String)
            JointProperties("CleatCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The main cleat's name text.
    ''' </summary>
    Public Property CleatName As String
        Get
            Return JointProperties("CleatName").Value
        End Get
        Set(value As String)
            JointProperties("CleatName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The main cleat's commodity text.
    ''' </summary>
    Public Property CleatCommodity As String
        Get
            Return JointProperties("CleatCommodity").Value
        End Get
        Set(value As String)
            JointProperties("CleatCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The main cleat's model role text.
    ''' </summary>
    Public Property CleatModelRole As String
        Get
            Return JointProperties("CleatModelRole").Value
        End Get
        Set(value As String)
            JointProperties("CleatModelRole").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The main cleat's catch-all text.
    ''' </summary>
    Public Property CleatOthers As String
        Get
            Return JointProperties("CleatOthers").Value
        End Get
        Set(value As String)
            JointProperties("CleatOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This begins the six-field group for the formed end. It has the same field set as the cleat
    ''' groups but no prefix entry.
    ''' </summary>
    Public Property FormedEndMaterial As String
        Get
            Return JointProperties("FormedEndMaterial").Value
        End Get
        Set(value As String)
            JointProperties("FormedEndMaterial").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The formed end's coating text.
    ''' </summary>
    Public Property FormedEndCoating As String
        Get
            Return JointProperties("FormedEndCoating").Value
        End Get
        Set(value As String)
            JointProperties("FormedEndCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The formed end's name text.
    ''' </summary>
    Public Property FormedEndName As String
        Get
            Return JointProperties("FormedEndName").Value
        End Get
        Set(value As String)
            JointProperties("FormedEndName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The formed end's commodity text.
    ''' </summary>
    Public Property FormedEndCommodity As String
        Get
            Return JointProperties("FormedEndCommodity").Value
        End Get
        Set(value As String)
            JointProperties("FormedEndCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The formed end's model role text.
    ''' </summary>
    Public Property FormedEndModelRole As String
        Get
            Return JointProperties("FormedEndModelRole").Value
        End Get
        Set(value As String)
            JointProperties("FormedEndModelRole").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The formed end's catch-all text.
    ''' </summary>
    Public Property FormedEndOthers As String
        Get
            Return JointProperties("FormedEndOthers").Value
        End Get
        Set(value As String)
            JointProperties("FormedEndOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This begins the pack plate's six-field group, which pairs with PackPlatePrefix above.
    ''' </summary>
    Public Property PackPlateMaterial As String
        Get
            Return JointProperties("PackPlateMaterial").Value
        End Get
        Set(value As String)
            JointProperties("PackPlateMaterial").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The pack plate's coating text.
    ''' </summary>
    Public Property PackPlateCoating As String
        Get
            Return JointProperties("PackPlateCoating").Value
        End Get
        Set(value As String)
            JointProperties("PackPlateCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The pack plate's name text.
    ''' </summary>
    Public Property PackPlateName As String
        Get
            Return JointProperties("PackPlateName").Value
        End Get
        Set(value As String)
            JointProperties("PackPlateName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The pack plate's commodity text.
    ''' </summary>
    Public Property PackPlateCommodity As String
        Get
            Return JointProperties("PackPlateCommodity").Value
        End Get
        Set(value As String)
            JointProperties("PackPlateCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The pack plate's model role text.
    ''' </summary>
    Public Property PackPlateModelRole As String
        Get
            Return JointProperties("PackPlateModelRole").Value
        End Get
        Set(value As String)
            JointProperties("PackPlateModelRole").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The pack plate's catch-all text.
    ''' </summary>
    Public Property PackPlateOthers As String
        Get
            Return JointProperties("PackPlateOthers").Value
        End Get
        Set(value As String)
            JointProperties("PackPlateOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The bolt group has five fields (type, grade, assembly, coating, model role) and lacks the
    ''' Name, Commodity and Others fields of the part groups.
    ''' </summary>
    Public Property BoltType As String
        Get
            Return JointProperties("BoltType").Value
        End Get
        Set(value As String)
            JointProperties("BoltType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The grade is kept as text, so values are compared as strings and not as numbers.
    ''' </summary>
    Public Property BoltGrade As String
        Get
            Return JointProperties("BoltGrade").Value
        End Get
        Set(value As String)
            JointProperties("BoltGrade").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The bolt assembly text.
    ''' </summary>
    Public Property BoltAssembly As String
        Get
            Return JointProperties("BoltAssembly").Value
        End Get
        Set(value As String)
            JointProperties("BoltAssembly").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The bolt coating, separate from any part group's coating.
    ''' </summary>
    Public Property BoltCoating As String
        Get
            Return JointProperties("BoltCoating").Value
        End Get
        Set(value As String)
            JointProperties("BoltCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The bolt model role text, last of the bolt group.
    ''' </summary>
    Public Property BoltModelRole As String
        Get
            Return JointProperties("BoltModelRole").Value
        End Get
        Set(value As String)
            JointProperties("BoltModelRole").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This begins the NSPackPlate six-field group. It has the same fields as PackPlate but
    ''' separate keys, so the two groups never share values.
    ''' </summary>
    Public Property NSPackPlateMaterial As String
        Get
            Return JointProperties("NSPackPlateMaterial").Value
        End Get
        Set(value As String)
            JointProperties("NSPackPlateMaterial").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The NSPackPlate coating text.
    ''' </summary>
    Public Property NSPackPlateCoating As String
        Get
            Return JointProperties("NSPackPlateCoating").Value
        End Get
        Set(value As String)
            JointProperties("NSPackPlateCoating").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The NSPackPlate name text.
    ''' </summary>
    Public Property NSPackPlateName As String
        Get
            Return JointProperties("NSPackPlateName").Value
        End Get
        Set(value As String)
            JointProperties("NSPackPlateName").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The NSPackPlate commodity text.
    ''' </summary>
    Public Property NSPackPlateCommodity As String
        Get
            Return JointProperties("NSPackPlateCommodity").Value
        End Get
        Set(value As String)
            JointProperties("NSPackPlateCommodity").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The NSPackPlate model role text.
    ''' </summary>
    Public Property NSPackPlateModelRole As String
        Get
            Return JointProperties("NSPackPlateModelRole").Value
        End Get
        Set(value As String)
            JointProperties("NSPackPlateModelRole").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The NSPackPlate catch-all text.
    ''' </summary>
    Public Property NSPackPlateOthers As String
        Get
            Return JointProperties("NSPackPlateOthers").Value
        End Get
        Set(value As String)
            JointProperties("NSPackPlateOthers").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The UW_ weld group has four fields: weld type, surface shape, preparation and thickness. The
    ''' LW_ group below repeats them and adds LW_DistFromUpper.
    ''' </summary>
    Public Property UW_WeldType As String
        Get
            Return JointProperties("UW_WeldType").Value
        End Get
        Set(value As String)
            JointProperties("UW_WeldType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The surface shape is kept as free text.
    ''' </summary>
    Public Property UW_SurfaceShape As String
        Get
            Return JointProperties("UW_SurfaceShape").Value
        End Get
        Set(value As String)
            JointProperties("UW_SurfaceShape").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The weld preparation text.
    ''' </summary>
    Public Property UW_WeldPreparation As String
        Get
            Return JointProperties("UW_WeldPreparation").Value
        End Get
        Set(value As String)
            JointProperties("UW_WeldPreparation").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The only numeric field in the UW_ group, stored as given.
    ''' </summary>
    Public Property UW_Thickness As Double
        Get
            Return JointProperties("UW_Thickness").Value
        End Get
        Set(value As Double)
            JointProperties("UW_Thickness").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This begins the LW_ weld group, parallel to UW_ but with its own keys.
    ''' </summary>
    Public Property LW_WeldType As String
        Get
            Return JointProperties("LW_WeldType").Value
        End Get
        Set(value As String)
            JointProperties("LW_WeldType").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The LW_ surface shape text.
    ''' </summary>
    Public Property LW_SurfaceShape As String
        Get
            Return JointProperties("LW_SurfaceShape").Value
        End Get
        Set(value As String)
            JointProperties("LW_SurfaceShape").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The LW_ preparation text.
    ''' </summary>
    Public Property LW_WeldPreparation As String
        Get
            Return JointProperties("LW_WeldPreparation").Value
        End Get
        Set(value As String)
            JointProperties("LW_WeldPreparation").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The LW_ thickness, numeric like UW_Thickness.
    ''' </summary>
    Public Property LW_Thickness As Double
        Get
            Return JointProperties("LW_Thickness").Value
        End Get
        Set(value As Double)
            JointProperties("LW_Thickness").Value = value
        End Set
    End Property

    ''' <summary>
    ''' This field exists only for the LW_ group. UW_ has no distance entry in this class.
    ''' </summary>
    Public Property LW_DistFromUpper As Double
        Get
            Return JointProperties("LW_DistFromUpper").Value
        End Get
        Set(value As Double)
            JointProperties("LW_DistFromUpper").Value = value
        End Set
    End Property

    ''' <summary>
    ''' One weld length stored as a Double, with no per-weld variant.
    ''' </summary>
    Public Property WeldSingleLength As Double
        Get
            Return JointProperties("WeldSingleLength").Value
        End Get
        Set(value As Double)
            JointProperties("WeldSingleLength").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Declared Integer, not Boolean, so any integer is accepted. If the stored value is
    ''' fractional, VB rounds it to the nearest even integer on read, so 2.5 reads back as 2 and 3.5
    ''' as 4.
    ''' </summary>
    Public Property WeldContinuous As Integer
        Get
            Return JointProperties("WeldContinuous").Value
        End Get
        Set(value As Integer)
            JointProperties("WeldContinuous").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Free weld text, stored and returned unchanged.
    ''' </summary>
    Public Property WeldText As String
        Get
            Return JointProperties("WeldText").Value
        End Get
        Set(value As String)
            JointProperties("WeldText").Value = value
        End Set
    End Property

    ''' <summary>
    ''' A standalone flag with a single key.
    ''' </summary>
    Public Property MetsecExist As Boolean
        Get
            Return JointProperties("MetsecExist").Value
        End Get
        Set(value As Boolean)
            JointProperties("MetsecExist").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The last flag, read and written like the others, and independent of the PackPlate text
    ''' fields.
    ''' </summary>
    Public Property PackPlateTabExist As Boolean
        Get
            Return JointProperties("PackPlateTabExist").Value
        End Get
        Set(value As Boolean)
            JointProperties("PackPlateTabExist").Value = value
        End Set
    End Property

End Class
