Imports ASBaseLibrary
Imports AstSTEELAUTOMATIONLib

''' <summary>
''' The cleat row matched for one secondary member: cleat and pack sections, bolt gauges, end
''' distances and bolts. CreatingObj reads these fields, changes some and restores them.
''' </summary>
Public Module CleatMatch
    Public ClassName, SectionName, PlateClassName, PlateName As String
    Public PPThickness, PPTopEndDist, PPBotEndDist, PPHoledia As Double
    Public GaugeLineWeb1, GaugeLineWeb2, CltGuageLineWeb, CltGuageLineFlang As Double
    Public EndDistTop, EndDistBot, SecMemThick, SecMemEndDist, BoltFlangeDia, CleatHeight As Double
    Public BoltExistOnSecondary, BoltExistOnMain As Boolean

    ''' <summary>
    ''' Reads the row of AstorRules.UK_SPT_TrimmerCleats for the main member's section, the
    ''' secondary member's section and ChkBot ("short" or "long"). With no row the rule is
    ''' cancelled.
    ''' </summary>
    Public Sub getCleat(Main As StraightBeam, Secondary As StraightBeam, ChkBot As String)
        Dim Cleats As New DSCODBCCOMLib.OdbcTable
        Cleats.SetCurrent("AstorRules.UK_SPT_TrimmerCleats")
        Cleats.AddSearchCriteria(1, Main.getProfType.getSectionName)
        Cleats.AddSearchCriteria(2, Secondary.getProfType.getSectionName)
        Cleats.AddSearchCriteria(3, ChkBot)
        If Not Cleats.Search() Then
            MsgBox("No trimmer cleat for " & Main.getProfType.getSectionName & " and " &
                   Secondary.getProfType.getSectionName & " (" & ChkBot & ")")
            Throw New CancelRuleException
        End If

        ClassName = Cleats.GetAt(4)
        SectionName = Cleats.GetAt(5)
        PlateClassName = Cleats.GetAt(6)
        PlateName = Cleats.GetAt(7)
        PPThickness = Cleats.GetAt(8)
        PPTopEndDist = Cleats.GetAt(9)
        PPBotEndDist = Cleats.GetAt(10)
        PPHoledia = Cleats.GetAt(11)
        GaugeLineWeb1 = Cleats.GetAt(12)
        GaugeLineWeb2 = Cleats.GetAt(13)
        CltGuageLineWeb = Cleats.GetAt(14)
        CltGuageLineFlang = Cleats.GetAt(15)
        EndDistTop = Cleats.GetAt(16)
        EndDistBot = Cleats.GetAt(17)
        SecMemThick = Cleats.GetAt(18)
        SecMemEndDist = Cleats.GetAt(19)
        BoltExistOnSecondary = Cleats.GetAt(20)
        BoltExistOnMain = Cleats.GetAt(21)
        BoltFlangeDia = Cleats.GetAt(22)
        CleatHeight = Cleats.GetAt(23)
    End Sub

End Module
