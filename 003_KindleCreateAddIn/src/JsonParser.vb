' Converts objects to and from JSON text through one JavaScriptSerializer shared by every call;
' the update code reads and writes its version and feature records this way.
Imports System.Web.Script.Serialization 'Imported reference from system.web.extensions.dll
Class JsonParser
    Private Shared jsonSerializer As JavaScriptSerializer = New JavaScriptSerializer()

    Public Shared Function getObjectFromJsonString(Of T)(jsonString As String) As T
        Return (jsonSerializer.Deserialize(Of T)(jsonString))
    End Function

    Public Shared Function serializeObjectToString(Of T)(obj As T) As String
        Return (jsonSerializer.Serialize(obj))
    End Function

End Class
