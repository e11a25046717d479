Imports CALRAVEL.Nodes.Drivers

Imports System.Collections
Imports Peldedor.Adranon.Serialize.BinSerializerEx

Namespace Metabase
' Dati generici riferiti alla Device Class


''' <summary>
''' Informazioni Generali Statiche (semi) e comuni a tutti gli Oggetti della Classe: Definizione Indirizzo di Variabili
''' <para>Antenato Specifico per Periferica</para>
''' </summary>
Public Class MetaDevice


End Class
''' <summary>
''' Informazioni Generali Statiche (semi) e comuni a tutti gli Oggetti della Classe: elenco Devices (Lista della spesa)
''' <para>Antenato Specifico per PRITAVIK Driver</para>
''' </summary>
Public MustInherit Class MetaDevices

    Private _devices As ArrayList
    ''' <summary>
    ''' Every concrete device list must supply its assembly file name.
    ''' </summary>
    Public MustOverride Property AssemblyFileName() As String

End Class


''' <summary>
''' Informazioni Generali Statiche (semi) e comuni a tutti gli Oggetti della Classe: elenco Devices Possibili (le culle)
''' <para>Antenato PRITAVIK Driver</para>
''' </summary>
Public MustInherit Class Meta


End Class

End Namespace
