Imports AstSTEELAUTOMATIONLib

''' <summary>
''' What the trimmer connections share: which sections they support, and the attributes their
''' roles carry. The rules keep a TrimmerConnection field but never create it, so every member is
''' Shared.
''' </summary>
Public Class TrimmerConnection

    ''' <summary>True when the member's section is in the cold-rolled profile table (column 2).</summary>
    Public Shared Function MemberAvailability(Member As StraightBeam) As Boolean
        Dim Profiles As New DSCODBCCOMLib.OdbcTable
        Profiles.SetCurrent("AstorRules.UK_SPT_ColdRolled_Profiles")
        Profiles.AddSearchCriteria(2, Member.getProfType.getSectionName)
        Return Profiles.Search()
    End Function

    Public Shared Sub EnableBeamAttributes(BeamRole As Role)
        BeamRole.Attribute(eAttributeCodes.eWithFinishingLine) = 1
        BeamRole.Attribute(eAttributeCodes.eWithFix3d) = 1
        BeamRole.Attribute(eAttributeCodes.eWithFunctionalArea) = 1
    End Sub

    Public Shared Sub EnableBoltAttributes(BoltRole As Role)
        EnableBeamAttributes(BoltRole)
    End Sub

End Class
