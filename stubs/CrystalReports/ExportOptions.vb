' Stand-in for Crystal Reports' export settings (CrystalDecisions.Shared), a renderer that can't be
' had here: the members the suite sets before ReportDocument.Export.
Namespace Global.CrystalDecisions.Shared

    Public Enum ExportFormatType
        PortableDocFormat
        Excel
        WordForWindows
    End Enum

    Public Enum ExportDestinationType
        DiskFile
    End Enum

    Public Class ExportOptions
        Public Property DestinationOptions As Object
        Public Property ExportFormatType As ExportFormatType
        Public Property ExportDestinationType As ExportDestinationType
    End Class

    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String = ""
    End Class

End Namespace
