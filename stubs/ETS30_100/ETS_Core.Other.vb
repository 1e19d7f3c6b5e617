' Replacement for the missing core engine assembly ETS30_100: engine methods outside the job groups
' D1-H (none called by the GP files so far).

Partial Public Interface _ETS_Core
End Interface

Partial Public Class ETS_CoreClass
End Class
