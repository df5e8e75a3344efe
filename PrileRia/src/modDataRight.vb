''' <summary>
''' Asks JYPublicBase for a user name under the given right key and default name. Returns the
''' FUserName it leaves in the dictionary, or an empty string if there is none.
''' </summary>
Module modDataRight

    Public Function GetTPUserOK(ByVal FRightKey As String, ByVal defaultUserName As String) As String
        Dim XBase As New JYPublicBase.Application()
        Dim oDict As New BFO.Dictionary
        oDict.Item("FRightKey") = FRightKey
        oDict.Item("defaultUserName") = defaultUserName
        XBase.GetTPUserName(MyEnv, oDict)
        If oDict.Lookup("FUserName") = True Then
            Return oDict.Txt("FUserName")
        Else
            Return String.Empty
        End If
    End Function

End Module
