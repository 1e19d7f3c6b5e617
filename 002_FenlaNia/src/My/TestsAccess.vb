' The tests reach the extension's Friend modules (App.SurfaceLayerHelpers, App.LayerFieldNames ...)
' the way the extension's own forms do.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("FenlaNia.Tests")>
