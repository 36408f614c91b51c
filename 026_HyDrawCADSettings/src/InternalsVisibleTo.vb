' The hose ID dialog (022) shows this part's balloon-shape picker and reads its Friend radio buttons,
' as it did when it had its own copy of the picker.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("HyDrawCADReAssignHoseID")>
