' Main document that extends the base document with a sub-document collection and a
' database-structure object. Both are created in the constructor and released in
' InternalDocDispose before the base cleanup runs. Emptiness combines the base document's own test
' with a sub-document count of zero.
Option Strict Off
Option Explicit On
Public Class CubeDocument
   Inherits CubeBaseDocument

   Private mSubDocs As CubeSubDocuments
   Private mDBF As CubeDbf

   Public Class CreateCubeDocumentOptions
      Inherits CubeBaseDocument.CreateCubeBaseDocumentOptions
   End Class

   Public Class CubeDocumentInfo
      Inherits CubeBaseDocument.CubeBaseDocumentInfo
      Public subDocCount As Integer

      Sub New()
         Me.subDocCount = 0
      End Sub
   End Class

   Sub New(ByRef options As CreateCubeDocumentOptions)
      MyBase.New(Nothing, CubeDocumentGUIDs.guidMainDocument, options)

      Me.mSubDocs = New CubeSubDocuments(Me)
      Me.mDBF = New CubeDbf
   End Sub

   Public Overloads Sub GetDocInfo(ByVal dstDocInfo As CubeDocumentInfo)
      MyBase.GetDocInfo(dstDocInfo)

      dstDocInfo.subDocCount = Me.mSubDocs.Count
      ' The document counts as empty only when the base reports empty and no sub-documents exist,
      ' so a single sub-document makes it non-empty.
      dstDocInfo.isEmpty = dstDocInfo.isEmpty And (dstDocInfo.subDocCount = 0)
   End Sub

   Public Function IsEmpty() As Boolean
      Dim docInfo As CubeDocumentInfo

      docInfo = New CubeDocumentInfo
      ' A fresh info object is built on each call, so the result always reflects the current
      ' sub-document count.
      Me.GetDocInfo(docInfo)
      Return docInfo.isEmpty
   End Function

   Public Function GetSubDocs() As CubeSubDocuments
      Return mSubDocs
   End Function

   Public Function GetDbStructure() As CubeDbf
      Return mDBF
   End Function

   Public Overrides Function Get3DLimits() As Types.coRect3d
      Return MyBase.Get3DLimits()
   End Function

   Protected Overrides Sub InternalDocDispose()
      mSubDocs.Dispose()
      Me.mSubDocs = Nothing
      mDBF.Dispose()
      Me.mDBF = Nothing

      MyBase.InternalDocDispose()
   End Sub

End Class
