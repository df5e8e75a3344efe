' Stand-in for the host's shared library JYPublicBase, namespace Fmt (formatting helpers): the
' plug-in imports it and uses nothing in it.
Namespace JYPublicBase.Fmt

    Public Module FmtLibrary
    End Module

End Namespace
