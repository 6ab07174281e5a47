Namespace AspNetMaker9_Travel_System_Centralized

    ' The CountryDictionary view: its caption and fields, and the state of the page that shows it.
    Public Class cCountryDictionary
        Public TableVar As String = "CountryDictionary"
        Public TableCaption As String
        Public Export As String = "" ' "print", "excel" or "word" while the page is exported
        Public RowAttributes As String = " class=""ewTableRow"""
        Public DictionaryID, CountryID, zName, Summary, Details, LanguageID, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

        Public Sub New(ByVal lang As cLanguage)
            TableCaption = lang.Phrase("CountryDictionary")
            DictionaryID = New cField("DictionaryID", lang.Phrase("CountryDictionary.DictionaryID"))
            CountryID = New cField("CountryID", lang.Phrase("CountryDictionary.CountryID"))
            zName = New cField("Name", lang.Phrase("CountryDictionary.zName"))
            Summary = New cField("Summary", lang.Phrase("CountryDictionary.Summary"))
            Details = New cField("Details", lang.Phrase("CountryDictionary.Details"))
            LanguageID = New cField("LanguageID", lang.Phrase("CountryDictionary.LanguageID"))
            UserID_Add = New cField("UserID_Add", lang.Phrase("CountryDictionary.UserID_Add"))
            Date_Add = New cField("Date_Add", lang.Phrase("CountryDictionary.Date_Add"))
            UserID_Edit = New cField("UserID_Edit", lang.Phrase("CountryDictionary.UserID_Edit"))
            Date_Edit = New cField("Date_Edit", lang.Phrase("CountryDictionary.Date_Edit"))
        End Sub

        ' Loads the record with the given DictionaryID into the fields' view values; False when there is none.
        Public Function LoadRow(ByVal key As String) As Boolean
            Dim row As DataRow = ew_LoadRow("SELECT * FROM CountryDictionary WHERE DictionaryID = @value", key)
            If row Is Nothing Then Return False
            For Each fld As cField In {DictionaryID, CountryID, zName, Summary, Details, LanguageID, UserID_Add, Date_Add, UserID_Edit, Date_Edit}
                fld.SetViewValue(row(fld.FldName))
            Next
            Return True
        End Function
    End Class

End Namespace
