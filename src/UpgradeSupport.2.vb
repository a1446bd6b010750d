Option Strict Off
Option Explicit On
Module UpgradeSupport
    ' Replace global runtime context instances.
    Friend RpsTLBIString_definst As New NET_RpsTLB.IString
    Friend DAODBEngine_definst As New DAO.DBEngine
End Module
