' Declares what a driver may call on a variable: setting its value, setting its supported
' operations (a flag set where read is 1 and write is 2, so both is 3), queueing datalogger
' blocks, and two datalogger bookkeeping properties.
Namespace Nodes

    Namespace Vars

        Namespace Internal

#Region "Classi"
            Public Interface iVarToDriver
                Property DLlastStartDateTimeReaded As DateTime
                Property DLlastEEPROMReadedEx As Integer

                Sub SetVarValue(ByVal value As Object)

                Sub EnqueueDataLoggerBlock(block As StruttureDati.Datalogger.DLBlock)
                Sub SetVarValueOpeSupported(ByVal ope As VAR_VALUE_SUPPORTED_OPE)

            End Interface
#End Region

        End Namespace

    End Namespace

End Namespace
