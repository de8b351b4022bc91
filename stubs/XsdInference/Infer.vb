' Stand-in for Microsoft.XsdInference.Infer, the XSD inference library that no registry serves.
' It hands the work on to the framework's System.Xml.Schema.XmlSchemaInference.
Namespace Microsoft.XsdInference

    Public Class Infer

        ' Infers the schemas of the document read by reader, one per target namespace.
        Public Function InferSchema(ByVal reader As XmlReader) As XmlSchemaCollection
            Dim oSet As XmlSchemaSet = New XmlSchemaInference().InferSchema(reader)
            oSet.Compile()
            Dim oCollection As New XmlSchemaCollection
            For Each oSchema As XmlSchema In oSet.Schemas()
                oCollection.Add(oSchema)
            Next
            Return oCollection
        End Function

    End Class

End Namespace
