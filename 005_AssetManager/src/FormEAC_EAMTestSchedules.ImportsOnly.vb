Imports Newtonsoft.Json
Imports belmemex.dba
Imports belmemex.mrg
Imports System.Data.SqlClient
Imports System.Net.Mail

Partial Public Class FormEAC_EAMTestSchedules
    Inherits Global.belmemex.util.BelmemexForm

End Class
