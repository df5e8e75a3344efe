' Stand-in for the host's shared library JYPublicBase, namespace TOPERPBLL (business layer): the
' plug-in imports it and uses nothing in it.
Namespace JYPublicBase.TOPERPBLL

    Public Module TOPERPBLLLibrary
    End Module

End Namespace
