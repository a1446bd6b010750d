''' <summary>
''' Module-level default instances, created once and shared across the program.
''' </summary>
Friend Module UpgradeSupport
    ' Replace global runtime context instances.
    Friend RpsTLBIString_definst As New NET_RpsTLB.IString
    Friend DAODBEngine_definst As New DAO.DBEngine
End Module
