' A section of the settings dialog (frmSettings) that can put its settings back to their defaults.
Public Interface iTTSettingsControl
    Sub RestoreDefaults()
End Interface
