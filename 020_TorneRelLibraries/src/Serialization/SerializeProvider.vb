Imports System.IO
Imports System.Xml.Serialization

Namespace Serialization
    ''' <summary>
    ''' Saves the public read/write properties of the derived object to an XML file and loads them back.
    ''' </summary>
    Public MustInherit Class SerializeProvider
        Private _Filename As String

        ''' <summary>
        ''' XmlIgnore keeps the path out of the XML, so Filename always names the file last used by
        ''' Save or Load, never a path stored inside it.
        ''' </summary>
        <XmlIgnore()>
        Public Property Filename() As String
            Get
                Return Me._Filename
            End Get
            Set(ByVal value As String)
                Me._Filename = value
            End Set
        End Property

        ''' <summary>
        ''' The file is overwritten. Filename changes only after Serialize returns, so a failed save
        ''' leaves the old path in place.
        ''' </summary>
        Public Overridable Sub Save(ByVal filename As String)
            Using writer As New StreamWriter(filename)
                Dim serializer As New XmlSerializer(Me.GetType())
                serializer.Serialize(writer, Me)
            End Using
            Me.Filename = filename
        End Sub

        ''' <summary>
        ''' type should be the derived type that Save wrote. A non-matching XML root makes
        ''' Deserialize throw, and a type not derived from SerializeProvider fails the cast.
        ''' </summary>
        Public Shared Function Load(ByVal filename As String, ByVal type As Type) As SerializeProvider
            Dim result As SerializeProvider
            Using reader As New StreamReader(filename)
                Dim serializer As New XmlSerializer(type)
                result = CType(serializer.Deserialize(reader), SerializeProvider)
            End Using
            result.Filename = filename
            Return result
        End Function
    End Class
End Namespace
