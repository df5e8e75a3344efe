' Stand-in for the barcode ActiveX BarFactoryOCX: the plug-in imports the namespace and uses
' nothing in it.
Namespace BarFactoryOCX

    Public Module BarFactoryLibrary
    End Module

End Namespace
