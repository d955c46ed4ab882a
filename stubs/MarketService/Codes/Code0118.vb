' Stand-in service code 0118 (006 wcIndustryIndex): the mai industry indices, computed from market.xml.

Partial Public Class Market
    ''' <summary>
    ''' Param "" (not read). Reply: the mai industries in market.xml's order (record k = IM field 5 + k), in the
    ''' layout of Code018; field 8 is the id of the IVM entries.
    ''' </summary>
    Private Function Code0118(ByVal Param As String) As String
        Return Me.IndustryRecords("mai")
    End Function
End Class
