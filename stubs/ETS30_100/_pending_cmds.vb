' PENDING (cmds helper): the core engine's type as App.WindowInterop names it, so that it builds
' before the engine replacement exists. The lead replaces this with the engine's ETS_Core.

Public Interface ETS_Core
End Interface
