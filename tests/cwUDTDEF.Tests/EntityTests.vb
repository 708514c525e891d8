Imports cwUDTDEF
Imports Xunit

Public Class EntityTests

    ''' <summary>
    ''' A component with two instances, R1 and R2, used by the tests below.
    ''' </summary>
    Private Shared Function NewComponentWithInstances() As clsComponent
        Dim objComponent As New clsComponent
        objComponent.Name = "RES_0603"
        objComponent.AddInstance().RefDes = "R1"
        objComponent.AddInstance().RefDes = "R2"
        Return objComponent
    End Function

    <Fact>
    Public Sub AddedInstancesAreFoundByReferenceDesignator()
        Dim objComponent As clsComponent = NewComponentWithInstances()

        Assert.Equal(2, objComponent.nInstances)
        ' The lookup ignores case: "r2" finds R2, and an unknown designator gives Nothing.
        Dim objFound As clsInstance = objComponent.GetInstanceByRefDes("r2")
        Assert.Same(objComponent.Instances(1), objFound)
        Assert.Same(objComponent, objFound.parentComponent)
        Assert.Null(objComponent.GetInstanceByRefDes("R3"))
    End Sub

    <Fact>
    Public Sub FilterOutHidesTheEntityAndItsInstancesAndFilterInShowsThem()
        Dim objComponent As clsComponent = NewComponentWithInstances()

        ' Filtering a component out cascades to every instance, and FilterIn reverses it for all
        ' of them.
        objComponent.FilterOut()
        Assert.True(objComponent.IsFilteredOut())
        Assert.True(objComponent.Instances.All(Function(i) i.IsFilteredOut()))

        objComponent.FilterIn()
        Assert.False(objComponent.IsFilteredOut())
        Assert.False(objComponent.Instances.Any(Function(i) i.IsFilteredOut()))
    End Sub

    <Fact>
    Public Sub CopySharesNoStateWithItsSource()
        Dim objSource As clsComponent = NewComponentWithInstances()
        objSource.Instances(0).Xpos = 5
        objSource.AddProperty().Value = "10k"
        objSource.Shape.AddExtrusion().AddLineSegment().x2 = 1

        ' CopyOf is a deep copy. Edits to the copy's name, instances, properties and shape, an
        ' extra instance, and filtering leave the source as it was. The copy's instances and shape
        ' point back to the copy, not the source.
        Dim objCopy As clsComponent = objSource.CopyOf()
        objCopy.Name = "CAP_0603"
        objCopy.Instances(0).Xpos = 7
        objCopy.Instances(1).RefDes = "C2"
        objCopy.Properties(0).Value = "1u"
        objCopy.Shape.Extrusions(0).LineSegments(0).x2 = 2
        objCopy.AddInstance()
        objCopy.FilterOut()

        Assert.Equal("RES_0603", objSource.Name)
        Assert.Equal(5.0, objSource.Instances(0).Xpos)
        Assert.Equal("R2", objSource.Instances(1).RefDes)
        Assert.Equal("10k", objSource.Properties(0).Value)
        Assert.Equal(1.0, objSource.Shape.Extrusions(0).LineSegments(0).x2)
        Assert.Equal(2, objSource.nInstances)
        Assert.False(objSource.IsFilteredOut())
        Assert.Same(objCopy, objCopy.Instances(0).parentComponent)
        Assert.Same(objCopy, objCopy.Shape.parentComponent)
    End Sub

    <Fact>
    Public Sub ACopyOfAComponentWhoseShapeHasNoExtrusionsHasNoneEither()
        Dim objSource As clsComponent = NewComponentWithInstances()
        ' A shape whose extrusion list is Nothing is copied as Nothing, not as an empty list.
        objSource.Shape.Extrusions = Nothing

        Assert.Null(objSource.CopyOf().Shape.Extrusions)
    End Sub

    <Fact>
    Public Sub ArcGivesItsCentreLengthAndTurnsTheOtherWayWhenReflected()
        Dim objExtrusion As New clsExtrusion
        Dim objArc As clsLineSegment = objExtrusion.AddLineSegment()
        objArc.segType = clsLineSegment.enumsegType.Arc
        ' An arc from (1, 0) to (0, 1) through 90 degrees has its centre at the origin and radius
        ' 1, so its length is 1 × π/2.
        objArc.x1 = 1 : objArc.y1 = 0
        objArc.x2 = 0 : objArc.y2 = 1
        objArc.IncludeAngle = 90

        Assert.Equal(0.0, objArc.CenterX, 6)
        Assert.Equal(0.0, objArc.CenterY, 6)
        Assert.Equal(Math.PI / 2, objArc.Length, 6)

        ' Reflecting negates X, so x1 goes from 1 to -1. The included angle flips from 90 to -90,
        ' keeping the arc's sweep, and the centre's X stays 0.
        objExtrusion.Reflect(True)
        Assert.Equal(-90.0, objArc.IncludeAngle)
        Assert.Equal(0.0, objArc.CenterX, 6)
        Assert.Equal(-1.0, objArc.x1)
    End Sub

End Class
