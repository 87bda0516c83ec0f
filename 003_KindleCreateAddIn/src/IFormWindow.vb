''' <summary>
''' Steps a form window implements to build, arrange, wire up and show its controls.
''' </summary>
Public Interface IFormWindow

    Sub initializeControls()
    Sub addProperties()
    Sub resizeControls()
    Sub positionControls()
    Sub registerEventHandlers()
    Sub connectParentAndChildControls()
    Sub displayWindow()
End Interface
