// Stand-in for the MapWinGIS ActiveX control's interop types (Interop.MapWinGIS): the OCX is a Windows host this machine can't have.
namespace MapWinGIS
{
    /// <summary>
    /// The control's event sink: one method for each event the control fires.
    /// </summary>
    public interface _DMapEvents
    {
        void DblClick();
        void MouseDown(short button, short shift, int x, int y);
        void MouseUp(short button, short shift, int x, int y);
        void MouseMove(short button, short shift, int x, int y);
        void FileDropped(string filename);
        void SelectBoxFinal(int left, int right, int bottom, int top);
        void SelectBoxDrag(int left, int right, int bottom, int top);
        void ExtentsChanged();
        void MapState(int layerHandle);
        void OnDrawBackBuffer(int backBuffer);
        void ShapeHighlighted(int layerHandle, int shapeIndex);
        void BeforeDrawing(int hDC, int xMin, int xMax, int yMin, int yMax, ref tkMwBoolean handled);
        void AfterDrawing(int hDC, int xMin, int xMax, int yMin, int yMax, ref tkMwBoolean handled);
        void TilesLoaded(bool snapShot, string key, bool fromCache);
        void MeasuringChanged(tkMeasuringAction action);
        void BeforeShapeEdit(int layerHandle, int shapeIndex, ref tkMwBoolean cancel);
        void ValidateShape(int layerHandle, Shape shape, ref tkMwBoolean cancel);
        void AfterShapeEdit(tkUndoOperation operation, int layerHandle, int shapeIndex);
        void ChooseLayer(double xProj, double yProj, ref int layerHandle);
        void ShapeValidationFailed(string errorMessage);
        void BeforeDeleteShape(tkDeleteTarget target, ref tkMwBoolean cancel);
        void ProjectionChanged();
        void UndoListChanged();
        void SelectionChanged(int layerHandle);
        void ShapeIdentified(int layerHandle, int shapeIndex, double pointX, double pointY);
        void LayerProjectionIsEmpty(int layerHandle, ref tkMwBoolean cancelAdding);
        void ProjectionMismatch(int layerHandle, ref tkMwBoolean cancelAdding, ref tkMwBoolean reproject);
        void LayerReprojected(int layerHandle, bool success);
        void LayerAdded(int layerHandle);
        void LayerRemoved(int layerHandle, bool fromRemoveAllLayers);
        void BackgroundLoadingStarted(int taskId, int layerHandle);
        void BackgroundLoadingFinished(int taskId, int layerHandle, int numFeatures, int numLoaded);
        void GridOpened(int layerHandle, string gridFilename, int bandIndex, bool isUsingProxy);
        void OnDrawBackBuffer2(int height, int width, int stride, int pixelFormat, int scan0);
        void BeforeLayers(int hDC, int xMin, int xMax, int yMin, int yMax, ref tkMwBoolean handled);
        void AfterLayers(int hDC, int xMin, int xMax, int yMin, int yMax, ref tkMwBoolean handled);
        void LayerReprojectedIncomplete(int layerHandle, int numReprojected, int numShapes);
        void BeforeVertexDigitized(ref double pointX, ref double pointY);
    }

    /// <summary>
    /// A shape of the control, handed to ValidateShape as it is.
    /// </summary>
    public interface Shape
    {
    }

    // The values are those the control passes in; the relay only copies them, it names none.
    public enum tkMwBoolean
    {
    }

    public enum tkDeleteTarget
    {
    }

    public enum tkMeasuringAction
    {
    }

    public enum tkUndoOperation
    {
    }
}
