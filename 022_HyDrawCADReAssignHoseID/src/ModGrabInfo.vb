''' <summary>
''' What the hose ID command hands on to the dialog code: its resource manager.
''' </summary>
Module ModGrabInfo
    Friend oResManager As RenneRo.ResManager
End Module
