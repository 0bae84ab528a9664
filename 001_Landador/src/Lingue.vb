''' <summary>
''' UI languages; modMain.setLanguage maps Inglese to "en" and any other value to "it-IT".
''' </summary>
Public Enum Lingue As Integer
    Italiano = 0
    Inglese = 1
End Enum
