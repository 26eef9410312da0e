Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' The base class of the page objects (cAgents_list, cAgents_view, ...): which page holds
    ''' them, their IDs and the table they work on.
    ''' </summary>
    Public Class AspNetMakerPage
        Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
        Protected m_Page As AspNetMakerPage
        Protected m_PageID As String
        Protected m_PageObjName As String
        Protected m_PageObjTypeName As String
        Protected m_TableName As String
        Protected m_Table As cTable

        Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property PageID() As String
            Get
                Return m_PageID
            End Get
        End Property

        Public ReadOnly Property PageObjName() As String
            Get
                Return m_PageObjName
            End Get
        End Property

        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property
    End Class
End Class
