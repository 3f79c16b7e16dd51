' Defines a joint rule that connects one main straight beam to two secondary straight beams.
' SupplyProperties registers the joint's parameters: once-per-joint values for the members, each
' secondary side's setout and cleat, and session-persistent part, bolt and weld settings. Query
' then selects the main member and then each secondary member in its own retry loop, validating
' every choice. It stores the three members in that order as the joint's input objects. Any error
' or refusal during Query ends the rule with CancelRuleException.
Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

Partial Public Class TrimmerConnectionDouble
    Inherits ASRuleBase

    ''' <summary>
    ''' The beam picked first in Query; both secondary members are validated against it.
    ''' </summary>
    Private m_Main_Member As StraightBeam
    ''' <summary>
    ''' The first secondary beam, accepted only after Validations against the main member succeeds.
    ''' </summary>
    Private m_Secondary_Member1 As StraightBeam
    ''' <summary>
    ''' The second secondary beam, which must pass both Validations and validation2, the latter also
    ''' taking the first secondary member.
    ''' </summary>
    Private m_Secondary_Member2 As StraightBeam
    ''' <summary>
    ''' Used in Query only to call MemberAvailability on the main member; nothing in this class
    ''' assigns it.
    ''' </summary>
    Private m_TCObject As TrimmerConnection

    ''' <summary>
    ''' The base class registers its properties first, and this class adds its own after them. Each
    ''' Add passes a name, a default value whose type matches the property (String, Integer, Double
    ''' or Boolean), a persistency mode, a small group number and further flags.
    ''' </summary>
    Protected Overrides Sub SupplyProperties()
        MyBase.SupplyProperties()

        With Me.JointProperties
            ' The three member names are the only properties registered with
            ' eTemplateMatching.Auto. Query fills MainMemberName, SecMember1Name and
            ' SecMember2Name from the selected beams' section names.
            .Add("MainMember", "", ePersistency.OncePerJoint, 1, Nothing, False, True, eTemplateMatching.Auto)
            .Add("SecondaryMember1", "", ePersistency.OncePerJoint, 1, Nothing, False, True, eTemplateMatching.Auto)
            .Add("SecondaryMember2", "", ePersistency.OncePerJoint, 1, Nothing, False, True, eTemplateMatching.Auto)

            ' Query overwrites these three flags on every run. It assigns Boolean values even
            ' though the defaults here are the integer 0.
            .Add("HotRolledExist", 0, ePersistency.OncePerJoint, 1, Nothing, False, False)
            .Add("WCPExist1", 0, ePersistency.OncePerJoint, 1, Nothing, False, False)
            .Add("WCPExist2", 0, ePersistency.OncePerJoint, 1, Nothing, False, False)

            ' Setout, clearance, end distance and bolt options for the first secondary member. The
            ' block at SecEndSetout2 repeats the same set for the second one.
            .Add("SecEndSetout", "", ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("Clearance", 0, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("EndDist", 0, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("UseCSKBoltSec", False, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("UseRCR", False, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("BoltInvertMain1", False, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("BoltInvertSec1", False, ePersistency.OncePerJoint, 1, Nothing, True, True)

            ' Second-side counterparts of the block above. UseRCR has no second-side copy.
            .Add("SecEndSetout2", "", ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("Clearance2", 0, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("EndDist2", 0, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("UseCSKBoltSec2", False, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("BoltInvertMain2", False, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("BoltInvertSec2", False, ePersistency.OncePerJoint, 1, Nothing, True, True)

            ' Parameters for the plate, forming direction and bolt layout, registered once for the
            ' whole joint rather than per side.
            .Add("HPlateThickness", 0.0, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("HPlateWidth", 0.0, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("HPlateEndDistance", 0.0, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("HPlateHoleDia", 0.0, ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("AutoFormDirection", "", ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("BoltArrangement", "", ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("TypePBoltDiameter", "", ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("TypePBoltCentres", "", ePersistency.OncePerJoint, 1, Nothing, True, True)
            .Add("TypeWNumberOfBolts", "", ePersistency.OncePerJoint, 1, Nothing, True, True)

            ' Cleat Component Parameters 
            .Add("StandardCleat", False, ePersistency.OncePerJoint, 2, Nothing, True, True)
            .Add("TrimmerCleatClass", "", ePersistency.OncePerJoint, 4, Nothing, True, True)
            .Add("TrimmerCleatSize", "", ePersistency.OncePerJoint, 4, Nothing, True, True)
            .Add("SwapCleatSide", False, ePersistency.OncePerJoint, 2, Nothing, True, True)
            .Add("SwapCleatOrient", False, ePersistency.OncePerJoint, 2, Nothing, True, True)
            .Add("FixingBoltCentres", 0.0, ePersistency.OncePerJoint, 2, Nothing, True, True)
            '  Back Mark Parameters
            .Add("BackMarkMain", 0.0, ePersistency.OncePerJoint, 3, Nothing, True, True)
            .Add("BackMarkSecondary", 0.0, ePersistency.OncePerJoint, 3, Nothing, True, True)
            .Add("EdgeDistanceTop", 0.0, ePersistency.OncePerJoint, 3, Nothing, True, True)
            .Add("EdgeDistanceBottom", 0.0, ePersistency.OncePerJoint, 3, Nothing, True, True)
            .Add("OffsetCleat", 0.0, ePersistency.OncePerJoint, 3, Nothing, True, True)

            ' Registered with both trailing flags False, the same as the HotRolledExist and
            ' WCPExist flags that Query computes rather than reads from the user.
            .Add("IsEqualAngle", False, ePersistency.OncePerJoint, 2, Nothing, False, False)

            ' Cleat Component Parameters 
            .Add("TrimmerCleatClass2", "", ePersistency.OncePerJoint, 5, Nothing, False, True)
            .Add("TrimmerCleatSize2", "", ePersistency.OncePerJoint, 5, Nothing, False, True)
            .Add("SwapCleatOrient2", False, ePersistency.OncePerJoint, 5, Nothing, False, True)

            '  Back Mark Parameters
            .Add("BackMarkSecondary2", 0.0, ePersistency.OncePerJoint, 5, Nothing, False, True)
            .Add("IsEqualAngle2", False, ePersistency.OncePerJoint, 5, Nothing, False, False)


            ' Everything from here to WeldText uses SessionPersistent instead of OncePerJoint.
            ' This covers alternative and standard cleat attributes, prefixes, special part,
            ' formed end, pack plate, bolt and weld settings.
            .Add("CleatAltMaterial", "", ePersistency.SessionPersistent, 2, Nothing, True, False)
            .Add("CleatAltCoating", "", ePersistency.SessionPersistent, 2, Nothing, True, False)
            .Add("CleatAltName", "", ePersistency.SessionPersistent, 2, Nothing, True, False)
            .Add("CleatAltCommodity", "", ePersistency.SessionPersistent, 2, Nothing, True, False)
            .Add("CleatAltModelRole", "", ePersistency.SessionPersistent, 2, Nothing, True, False)
            .Add("CleatAltOthers", "", ePersistency.SessionPersistent, 2, Nothing, True, False)

            .Add("CleatPrefix", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("PackPlatePrefix", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("Lot_Phase", "", ePersistency.SessionPersistent, 1, Nothing, True, False)

            .Add("CleatMaterial", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("CleatCoating", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("CleatName", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("CleatCommodity", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("CleatModelRole", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("CleatOthers", "", ePersistency.SessionPersistent, 1, Nothing, True, False)

            .Add("SpecialPartMaterial", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("SpecialPartCoating", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("SpecialPartName", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("SpecialPartCommodity", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("SpecialPartModelRole", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("SpecialPartOthers", "", ePersistency.SessionPersistent, 1, Nothing, True, False)

            .Add("FormedEndMaterial", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("FormedEndCoating", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("FormedEndName", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("FormedEndCommodity", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("FormedEndModelRole", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("FormedEndOthers", "", ePersistency.SessionPersistent, 1, Nothing, True, False)

            .Add("PackPlateMaterial", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("PackPlateCoating", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("PackPlateName", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("PackPlateCommodity", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("PackPlateModelRole", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("PackPlateOthers", "", ePersistency.SessionPersistent, 1, Nothing, True, False)

            .Add("BoltType", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("BoltGrade", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("BoltAssembly", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("BoltCoating", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("BoltModelRole", "", ePersistency.SessionPersistent, 1, Nothing, True, False)

            .Add("NSPackPlateMaterial", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("NSPackPlateCoating", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("NSPackPlateName", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("NSPackPlateCommodity", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("NSPackPlateModelRole", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("NSPackPlateOthers", "", ePersistency.SessionPersistent, 1, Nothing, True, False)

            ' Upper and lower weld settings (UW_ and LW_ prefixes) share one layout; only the LW_
            ' set adds a distance from the upper weld.
            .Add("UW_WeldType", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("UW_SurfaceShape", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("UW_WeldPreparation", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("UW_Thickness", 0.0, ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("LW_WeldType", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("LW_SurfaceShape", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("LW_WeldPreparation", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("LW_Thickness", 0.0, ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("LW_DistFromUpper", 0.0, ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("WeldLocation", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("WeldSingleLength", 0.0, ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("WeldContinuous", 0, ePersistency.SessionPersistent, 1, Nothing, True, False)
            .Add("WeldText", "", ePersistency.SessionPersistent, 1, Nothing, True, False)
            ' Two more flags that are not shown for input (both flags False) and are kept once per
            ' joint.
            .Add("MetsecExist", False, ePersistency.OncePerJoint, 1, Nothing, False, False)
            .Add("PackPlateTabExist", False, ePersistency.OncePerJoint, 1, Nothing, False, False)

        End With
    End Sub


    ''' <summary>
    ''' After the base query, Query copies the first-side cleat settings into their second-side
    ''' properties. It then collects the main member and two secondary members into an objects array
    ''' in a fixed order: main first, then secondary 1, then secondary 2. That array becomes
    ''' ThisJoint.InputObjects and CheckTemplateTable runs only after all three are accepted.
    ''' </summary>
    Public Overrides Sub Query(pAstUI As AstUI)
        MyBase.Query(pAstUI)

        Try
            TrimmerCleatClass2 = TrimmerCleatClass
            TrimmerCleatSize2 = TrimmerCleatSize
            SwapCleatOrient2 = SwapCleatOrient
            BackMarkSecondary2 = BackMarkSecondary
            ' Both strings are shown in the retry prompt (message and caption), so they carry
            ' whatever the last validation call left in them.
            Dim varStrMsg As String = ""
            Dim varStrVali As String = ""

            ' The array is built locally and assigned to the joint only at the end, so a cancelled
            ' selection leaves InputObjects untouched.
            Dim Mobjects As AstObjectsArr = ThisJoint.CreateObjectsArray()

            ' The main member is selected once, with no validation loop; the prompt text comes
            ' from GUI string 83501.
            GeneralHelpers.SelectSingleObject(pAstUI, eClassType.stStraightBeam, m_Main_Member, 83501, True)
            MainMemberName = m_Main_Member.getProfType.getSectionName
            Mobjects.Add(m_Main_Member)

            ' HotRolledExist is the inverse of MemberAvailability: a True result clears the flag,
            ' and a False result sets it.
            If m_TCObject.MemberAvailability(m_Main_Member) Then
                HotRolledExist = False
            Else
                HotRolledExist = True
            End If

            ' The loop repeats until a beam passes Validations against the main member. Each
            ' failure asks the user whether to retry, and only a Yes answer returns to selection.
            Do
                GeneralHelpers.SelectSingleObject(pAstUI, eClassType.stStraightBeam, m_Secondary_Member1, 83503, True)

                SecMember1Name = m_Secondary_Member1.getProfType.getSectionName
                ' The match is an exact, case-sensitive string comparison against "HIS WCP"; any
                ' other section name clears the flag.
                If SecMember1Name = "HIS WCP" Then
                    WCPExist1 = True
                Else
                    WCPExist1 = False
                End If
                If Validations(m_Main_Member, m_Secondary_Member1, varStrVali, varStrMsg) Then
                    ' Only a validated beam is added, so a rejected pick never reaches the input
                    ' objects.
                    Mobjects.Add(m_Secondary_Member1)
                    Exit Do
                End If
                ' The prompt joins the validation message, a newline and GUI string 83562, uses
                ' varStrVali as the caption, and labels its buttons with GUI strings 83567 and
                ' 83568.
                If ASMessageBox.Show(varStrMsg + Environment.NewLine + DatabaseUtilities.GetGUIString(83562),
                    varStrVali, MessageBoxIcon.Exclamation,
                    DatabaseUtilities.GetGUIString(83567), DatabaseUtilities.GetGUIString(83568), "") <> ASMessageBoxResults.Yes Then
                    ' This throw happens inside the Try, so the Catch below also receives it,
                    ' shows its message and throws a new CancelRuleException.
                    Throw New CancelRuleException
                End If
            Loop

            ' Same retry pattern as the first secondary member, but acceptance needs both checks.
            ' Validations compares against the main member, then validation2 checks all three
            ' members together.
            Do
                GeneralHelpers.SelectSingleObject(pAstUI, eClassType.stStraightBeam, m_Secondary_Member2, 83504, True)

                SecMember2Name = m_Secondary_Member2.getProfType.getSectionName
                If SecMember2Name = "HIS WCP" Then
                    WCPExist2 = True
                Else
                    WCPExist2 = False
                End If
                If Validations(m_Main_Member, m_Secondary_Member2, varStrVali, varStrMsg) Then
                    ' validation2 runs only when Validations has already passed, so a beam failing
                    ' both checks shows the message from Validations.
                    If validation2(m_Main_Member, m_Secondary_Member1, m_Secondary_Member2, varStrMsg, varStrVali) = True Then
                        Mobjects.Add(m_Secondary_Member2)
                        Exit Do
                    End If
                End If
                If ASMessageBox.Show(varStrMsg + Environment.NewLine + DatabaseUtilities.GetGUIString(83562),
                    varStrVali, MessageBoxIcon.Exclamation,
                    DatabaseUtilities.GetGUIString(83567), DatabaseUtilities.GetGUIString(83568), "") <> ASMessageBoxResults.Yes Then
                    Throw New CancelRuleException
                End If
            Loop

            ' InputObjects is set only here, after all three members have been accepted, and
            ' always in the order main, secondary 1, secondary 2.
            ThisJoint.InputObjects = Mobjects
            CheckTemplateTable()
        Catch ex As Exception
            ' Every exception, including a user cancel or a null member or profile during
            ' selection, is shown through the joint's message display. The rule then ends with a
            ' fresh CancelRuleException, so callers see only a cancellation.
            ThisJoint.DisplayStringMessage(ex.Message, False)
            Throw New CancelRuleException
        End Try

    End Sub

    ''' <summary>
    ''' Always reports success and sets the feature name to the fixed value "HSConnections",
    ''' whatever the joint's state.
    ''' </summary>
    Public Overrides Function GetFeatureName(ByRef FeatureName As String) As Boolean
        FeatureName = "HSConnections"
        Return True
    End Function

End Class
