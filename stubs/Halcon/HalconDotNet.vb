' Stand-in for MVTec HALCON/.NET (HalconDotNet): tuples, iconic objects and the shape-model operators the program
' calls. Images made with GenImage1 keep their pixels and shape models keep their template and origin (and can be
' written and read back), but FindScaledShapeModel finds nothing: it returns empty tuples.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Namespace HalconDotNet

    Public Class HTupleElement
        Private ReadOnly _value As Object
        Friend Sub New(value As Object)
            _value = value
        End Sub
        Public ReadOnly Property D As Double
            Get
                Return Convert.ToDouble(_value, CultureInfo.InvariantCulture)
            End Get
        End Property
        Public ReadOnly Property I As Integer
            Get
                Return Convert.ToInt32(_value, CultureInfo.InvariantCulture)
            End Get
        End Property
        Public ReadOnly Property S As String
            Get
                Return Convert.ToString(_value, CultureInfo.InvariantCulture)
            End Get
        End Property
    End Class

    Public Class HTuple
        Friend ReadOnly Values As New List(Of Object)

        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As Object())
            Me.Values.AddRange(values)
        End Sub

        Public Shared Widening Operator CType(value As Integer) As HTuple
            Return New HTuple(value)
        End Operator
        Public Shared Widening Operator CType(value As Long) As HTuple
            Return New HTuple(value)
        End Operator
        Public Shared Widening Operator CType(value As Double) As HTuple
            Return New HTuple(value)
        End Operator
        Public Shared Widening Operator CType(value As String) As HTuple
            Return New HTuple(value)
        End Operator
        Public Shared Widening Operator CType(value As IntPtr) As HTuple
            Return New HTuple(value)
        End Operator

        Default Public ReadOnly Property Item(index As Integer) As HTupleElement
            Get
                Return New HTupleElement(Values(index))
            End Get
        End Property

        Public Function TupleLength() As Integer
            Return Values.Count
        End Function

        ''' <summary>Degrees to radians, element by element.</summary>
        Public Function TupleRad() As HTuple
            Return New HTuple(Values.Select(Function(v) CObj(Convert.ToDouble(v, CultureInfo.InvariantCulture) * Math.PI / 180)).ToArray())
        End Function

        Friend Function Text() As String
            Return If(Values.Count = 0, "", Convert.ToString(Values(0), CultureInfo.InvariantCulture))
        End Function
    End Class

    ''' <summary>An iconic object; here an 8-bit image (width, height, pixels row by row).</summary>
    Public Class HObject
        Implements IDisposable
        Friend Width As Integer, Height As Integer
        Friend Pixels As Byte() = New Byte() {}
        Public Sub New()
        End Sub
        Public Function Clone() As HObject
            Return New HObject With {.Width = Width, .Height = Height, .Pixels = DirectCast(Pixels.Clone(), Byte())}
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            Pixels = New Byte() {}
            Width = 0 : Height = 0
        End Sub
    End Class

    Public Class HImage
        Inherits HObject
        Public Sub New()
        End Sub
        Public Sub New(obj As HObject)
            Width = obj.Width : Height = obj.Height : Pixels = DirectCast(obj.Pixels.Clone(), Byte())
        End Sub
    End Class

    Public NotInheritable Class HOperatorSet
        Private Class ShapeModel
            Public Template As HObject
            Public Row As Double, Column As Double
        End Class
        Private Shared ReadOnly _models As New Dictionary(Of Long, ShapeModel)
        Private Shared _next As Long

        Private Sub New()
        End Sub

        Private Shared Function Model(modelID As HTuple) As ShapeModel
            Dim m As ShapeModel = Nothing
            SyncLock _models
                If modelID.TupleLength() = 0 OrElse Not _models.TryGetValue(CLng(modelID(0).D), m) Then Throw New InvalidOperationException("Invalid shape model handle.")
            End SyncLock
            Return m
        End Function

        Private Shared Function Register(m As ShapeModel) As HTuple
            SyncLock _models
                _next += 1
                _models(_next) = m
                Return New HTuple(_next)
            End SyncLock
        End Function

        ''' <summary>Makes a byte image from width x height bytes at the pointer.</summary>
        Public Shared Sub GenImage1(ByRef image As HObject, type As HTuple, width As HTuple, height As HTuple, pixelPointer As HTuple)
            ' Only "byte" images are accepted here, while HALCON's GenImage1 also takes other
            ' pixel types such as int2, uint2 or real; any other type throws.
            If type.Text() <> "byte" Then Throw New NotSupportedException("Only byte images.")
            Dim w = width(0).I, h = height(0).I
            Dim px(w * h - 1) As Byte
            Marshal.Copy(CType(pixelPointer.Values(0), IntPtr), px, 0, px.Length)
            image = New HObject With {.Width = w, .Height = h, .Pixels = px}
        End Sub

        Public Shared Sub CreateScaledShapeModel(template As HObject, numLevels As HTuple, angleStart As HTuple, angleExtent As HTuple, angleStep As HTuple, scaleMin As HTuple, scaleMax As HTuple, scaleStep As HTuple, optimization As HTuple, metric As HTuple, contrast As HTuple, minContrast As HTuple, ByRef modelID As HTuple)
            If template Is Nothing OrElse template.Width = 0 Then Throw New ArgumentException("Empty template image.")
            ' This stub ignores every parameter but the template and only stores a copy of the
            ' image under a new handle, while HALCON builds a pyramid of edge models from the
            ' levels, angle, scale and contrast arguments.
            modelID = Register(New ShapeModel With {.Template = template.Clone()})
        End Sub

        Public Shared Sub SetShapeModelOrigin(modelID As HTuple, row As HTuple, column As HTuple)
            Dim m = Model(modelID)
            m.Row = row(0).D : m.Column = column(0).D
        End Sub

        Public Shared Sub ClearShapeModel(modelID As HTuple)
            SyncLock _models
                If modelID.TupleLength() > 0 Then _models.Remove(CLng(modelID(0).D))
            End SyncLock
        End Sub

        Public Shared Sub WriteShapeModel(modelID As HTuple, fileName As HTuple)
            Dim m = Model(modelID)
            ' The file has only this stub's own layout (width, height, origin row and column, then
            ' the pixels), so ReadShapeModel here reads back only files this stub wrote, not shape
            ' models written by HALCON.
            Using w As New BinaryWriter(File.Create(fileName.Text()))
                w.Write(m.Template.Width) : w.Write(m.Template.Height) : w.Write(m.Row) : w.Write(m.Column)
                w.Write(m.Template.Pixels)
            End Using
        End Sub

        Public Shared Sub ReadShapeModel(fileName As HTuple, ByRef modelID As HTuple)
            Using r As New BinaryReader(File.OpenRead(fileName.Text()))
                Dim t As New HObject With {.Width = r.ReadInt32(), .Height = r.ReadInt32()}
                Dim m As New ShapeModel With {.Template = t, .Row = r.ReadDouble(), .Column = r.ReadDouble()}
                t.Pixels = r.ReadBytes(t.Width * t.Height)
                modelID = Register(m)
            End Using
        End Sub

        ''' <summary>Searches the image for the model; this stand-in finds no instance, so all outputs are empty.</summary>
        Public Shared Sub FindScaledShapeModel(image As HObject, modelID As HTuple, angleStart As HTuple, angleExtent As HTuple, scaleMin As HTuple, scaleMax As HTuple, minScore As HTuple, numMatches As HTuple, maxOverlap As HTuple, subPixel As HTuple, numLevels As HTuple, greediness As HTuple, ByRef row As HTuple, ByRef column As HTuple, ByRef angle As HTuple, ByRef scale As HTuple, ByRef score As HTuple)
            Model(modelID)
            row = New HTuple : column = New HTuple : angle = New HTuple : scale = New HTuple : score = New HTuple
        End Sub
    End Class

End Namespace
