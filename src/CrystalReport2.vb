''' <summary>
''' The typed report that printForm loads from CrystalReport2.rpt and fills with parameters.
''' </summary>
Public Class CrystalReport2
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

End Class
