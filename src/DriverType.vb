''' <summary>
''' The audio driver a device belongs to, numbered as Encoder's device types.
''' </summary>
Public Enum DriverType
    DirectSound = 0
    WASAPI = 1
    ASIO = 2
End Enum
