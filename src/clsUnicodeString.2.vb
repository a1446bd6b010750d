Option Strict Off
Option Explicit On
''' <summary>
''' Friend class, visible only inside this assembly. It implements the parameter-type interface and
''' adds nothing.
''' </summary>
Friend Class clsUnicodeString
    Implements NET_RpsTLB._IParamType
End Class
