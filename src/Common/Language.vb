Imports System.Xml

Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Phrases and table/field captions read from the language file admin/lang/english.xml
    ''' (read once, then kept in the application cache).
    ''' </summary>
    Public Class cLanguage
        ''' <summary>
        ''' One XmlDocument shared through the application cache, so several requests may hold the
        ''' same instance; this class only reads it.
        ''' </summary>
        Private ReadOnly m_Doc As XmlDocument

        Public Sub New(ByVal page As AspNetMakerPage)
            Dim path As String = HttpContext.Current.Server.MapPath("~/admin/lang/english.xml")
            ' TryCast gives Nothing when the entry is absent or has been dropped, which makes the
            ' constructor load the file again.
            m_Doc = TryCast(HttpRuntime.Cache(path), XmlDocument)
            If m_Doc Is Nothing Then
                m_Doc = New XmlDocument
                m_Doc.Load(path)
                ' The file path is both the cache key and the dependency, so editing english.xml
                ' removes the entry and the next page to be built reloads it.
                HttpRuntime.Cache.Insert(path, m_Doc, New System.Web.Caching.CacheDependency(path))
            End If
        End Sub

        Private Function Attr(ByVal xpath As String, ByVal fallback As String) As String
            Dim node As XmlNode = m_Doc.SelectSingleNode(xpath)
            ' A missing node yields the caller's fallback; for Phrase that is the ID itself, so
            ' Phrase("PleaseSelect") returns "PleaseSelect" when the file lacks that phrase.
            Return If(node Is Nothing, fallback, node.Value)
        End Function

        Public Function Phrase(ByVal id As String) As String
            Return Attr("/language/phrase[@id='" & id & "']/@value", id)
        End Function

        Public Function TablePhrase(ByVal tableVar As String, ByVal fallback As String) As String
            Return Attr("/language/table[@id='" & tableVar & "']/@caption", fallback)
        End Function

        Public Function FieldPhrase(ByVal tableVar As String, ByVal fieldVar As String, ByVal fallback As String) As String
            Return Attr("/language/table[@id='" & tableVar & "']/field[@id='" & fieldVar & "']/@caption", fallback)
        End Function
    End Class
End Class
