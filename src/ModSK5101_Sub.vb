''' <summary>
''' The key of the product being taken into the work tables, and department and maker names by code.
''' </summary>
Public Module ModSK5101_Sub

    Public Structure udtItemData
        Public intBUMON As Integer
        Public intMaker As Integer
        Public strHINBAN As String
    End Structure

    Public gItemData As udtItemData

    ''' <summary>The department's name from the department master.</summary>
    Public Function gFncBUMON_Nm_Get(ByVal intBUMON As Integer) As String
        gobjBumon.mintKAISYA = gintIni会社
        Return gobjBumon.fnc名称_Get(intBUMON)
    End Function

    ''' <summary>The maker's name from the maker master.</summary>
    Public Function gFncMAKER_Nm_Get(ByVal intMaker As Integer) As String
        gobjMaker.mintKAISYA = gintIni会社
        Return gobjMaker.fnc名称_Get(intMaker)
    End Function

End Module
