' Stand-in for the COM XML library MSXML2: the plug-in imports the namespace and uses nothing in it.
Namespace MSXML2

    Public Module MSXML2Library
    End Module

End Namespace
