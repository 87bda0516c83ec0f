''' <summary>
''' Base of the wizard window configs: the sizes (percentages of the screen or panel), texts and
''' images that the windows read, with defaults under which each window lays out.
''' </summary>
Public Class GuideWizardConfig

End Class
