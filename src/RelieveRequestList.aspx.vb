Imports System.Data.SqlClient
Imports System.Web

Partial Public Class NS_RelieveRequestList
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
End Class
