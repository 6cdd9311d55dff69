''' <summary>
''' Un camp de metadate citit din tabela DMSMetadata, impreuna cu controlul care il editeaza.
''' </summary>
Public Class clsParametru
    Public IdParametru As Long
    Public Denumire As String
    Public Tip As Integer
    Public NoDecimalDigits As Integer
    Public Valoare As String
    Public ValoareData As Date
    Public SQLSource As String
    Public Height As Integer
    Public Categorie As String
    Public DataTable As DataTable
    Public CTRL As Control
End Class
