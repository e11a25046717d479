Namespace Nodes

    Namespace Devices

#Region "Device"

        ''' <summary>
        ''' DEVICE_TYPE_UNKNOWN is 0, the value of an unset field.
        ''' </summary>
        Public Enum DEVICE_TYPE As Short ' Supportati
            DEVICE_TYPE_UNKNOWN
            DEVICE_TYPE_ANALOG
            DEVICE_TYPE_DIGITAL
        End Enum

        ''' <summary>
        ''' DEVICE_CHANGED_STATUS is 1. The values follow declaration order.
        ''' </summary>
        Public Enum DEVICE_CHANGED_REASON As Integer ' Supportati
            DEVICE_CHANGED_MONITOR       ' La modifica è un evento generato dal driver
            DEVICE_CHANGED_STATUS

        End Enum

#End Region

    End Namespace

End Namespace
