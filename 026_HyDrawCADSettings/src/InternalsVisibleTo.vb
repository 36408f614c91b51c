' The hose ID dialog (022) and the item ID and balloon dialogs (023) show this part's balloon-shape
' picker and read its Friend radio buttons, as they did when they had their own copies of the picker.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("HyDrawCADReAssignHoseID")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GallaNo")>
