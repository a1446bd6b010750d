Option Strict Off
Option Explicit On

''' <summary>
''' Friend class that implements the parameter-type interface and adds no members of its own.
''' </summary>
Friend Class clsWirelessPointID
    Implements NET_RpsTLB._IParamType
End Class
