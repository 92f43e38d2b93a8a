Imports ZalsaDex.DictionaryExtensions
Imports ZalsaDex.General

'[Opis globalni postavki izvjetaja]
Partial Public Module MasterReportSettings

    '[Lista postavki izvjetaja]
    '+++++++++++++++++++++++++++
    Public Property ReportSettings As New ClsReportSettings
    '+++++++++++++++++++++++++++


End Module
