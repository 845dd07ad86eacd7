''' <summary>
''' Holds public, freely writable settings with defaults: square size and spacing, a minimum pixel
''' area, a filter fraction and a size preset.
''' </summary>
Public Class VsCalTarget
    Public Enum PresetType
        none = 0
        Small = 1
        Medium = 2
        Large = 3
    End Enum
    Public MinPixelArea As Integer = 50
    Public SquareSize As Single = 20.0F
    Public SquareSpacing As Single = 30.0F
    Public FilterDistFraction As Single = 20.0F
    ''' <summary>
    ''' Defaults to Large, not none, even though none is the enum's zero value.
    ''' </summary>
    Public Preset As PresetType = PresetType.Large

End Class
