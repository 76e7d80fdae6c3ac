/*
 * Receives callbacks from the MapWinGIS map control through its COM event interface and turns each
 * one into a call on the owning AxMap. Every handler follows one path. It packs the callback's
 * arguments into a new argument object, or a plain System.EventArgs when the callback has none. It
 * then calls the matching RaiseOn method on parent, passing parent as the sender, so subscribers
 * see the AxMap rather than this relay. For callbacks with ref parameters, subscribers may change
 * the argument object's public fields during the raise, and the relay copies those fields back
 * into the ref parameters afterwards. The only state is the parent reference, set once in the
 * constructor.
 */
namespace AxMapWinGIS
{
    using System;
    using System.Runtime.InteropServices;
    
    /// <summary>
    /// Implements the MapWinGIS OCX event interface and is attached to the AxHost (inheriting) class for the MapWinGIS control library,
    /// thereby capturing all of the OCX events. Each event is relayed to the parent AxMap control, which raises
    /// the managed .NET events.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxMapEventMulticaster : MapWinGIS._DMapEvents
    {
        /// <summary>
        /// The AxMap whose RaiseOn methods receive every relayed event; it is also the sender
        /// handed to subscribers. Nothing checks it, so a null parent would surface as a
        /// NullReferenceException on the first callback rather than at construction.
        /// </summary>
        private AxMap parent;
        public AxMapEventMulticaster(AxMap parent)
        {
            this.parent = parent;
        }
        /// <summary>
        /// Callbacks without payload, this one plus ExtentsChanged, ProjectionChanged and
        /// UndoListChanged, get a fresh System.EventArgs instead of a dedicated argument class.
        /// </summary>
        public virtual void DblClick()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnDblClick(parent, e);
        }
        /// <summary>
        /// Button, shift and pixel coordinates pass through unchanged. MouseUp and MouseMove carry
        /// the same payload shape, but each has its own argument class so the AxMap can expose
        /// separate typed events.
        /// </summary>
        public virtual void MouseDown(short button, short shift, int x, int y)
        {
            _DMapEvents_MouseDownEvent e = new _DMapEvents_MouseDownEvent(button, shift, x, y);
            parent.RaiseOnMouseDownEvent(parent, e);
        }
        public virtual void MouseUp(short button, short shift, int x, int y)
        {
            _DMapEvents_MouseUpEvent e = new _DMapEvents_MouseUpEvent(button, shift, x, y);
            parent.RaiseOnMouseUpEvent(parent, e);
        }
        public virtual void MouseMove(short button, short shift, int x, int y)
        {
            _DMapEvents_MouseMoveEvent e = new _DMapEvents_MouseMoveEvent(button, shift, x, y);
            parent.RaiseOnMouseMoveEvent(parent, e);
        }
        public virtual void FileDropped(string filename)
        {
            _DMapEvents_FileDroppedEvent e = new _DMapEvents_FileDroppedEvent(filename);
            parent.RaiseOnFileDropped(parent, e);
        }
        /// <summary>
        /// Arguments go in the order left, right, bottom, top, and the argument constructor takes
        /// the same order. All four are int, so swapping two of them here would mix up edges
        /// without any compile error.
        /// </summary>
        public virtual void SelectBoxFinal(int left, int right, int bottom, int top)
        {
            _DMapEvents_SelectBoxFinalEvent e = new _DMapEvents_SelectBoxFinalEvent(left, right, bottom, top);
            parent.RaiseOnSelectBoxFinal(parent, e);
        }
        public virtual void SelectBoxDrag(int left, int right, int bottom, int top)
        {
            _DMapEvents_SelectBoxDragEvent e = new _DMapEvents_SelectBoxDragEvent(left, right, bottom, top);
            parent.RaiseOnSelectBoxDrag(parent, e);
        }
        public virtual void ExtentsChanged()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnExtentsChanged(parent, e);
        }
        public virtual void MapState(int layerHandle)
        {
            _DMapEvents_MapStateEvent e = new _DMapEvents_MapStateEvent(layerHandle);
            parent.RaiseOnMapState(parent, e);
        }
        public virtual void OnDrawBackBuffer(int backBuffer)
        {
            _DMapEvents_OnDrawBackBufferEvent e = new _DMapEvents_OnDrawBackBufferEvent(backBuffer);
            parent.RaiseOnOnDrawBackBuffer(parent, e);
        }
        public virtual void ShapeHighlighted(int layerHandle, int shapeIndex)
        {
            _DMapEvents_ShapeHighlightedEvent e = new _DMapEvents_ShapeHighlightedEvent(layerHandle, shapeIndex);
            parent.RaiseOnShapeHighlighted(parent, e);
        }
        /// <summary>
        /// Two-way callback: the incoming handled value seeds e.handled, subscribers may overwrite
        /// that field, and the final value is copied back to the control.
        /// </summary>
        public virtual void BeforeDrawing(int hDC, int xMin, int xMax, int yMin, int yMax, ref MapWinGIS.tkMwBoolean handled)
        {
            _DMapEvents_BeforeDrawingEvent e = new _DMapEvents_BeforeDrawingEvent(hDC, xMin, xMax, yMin, yMax, handled);
            parent.RaiseOnBeforeDrawing(parent, e);
            // Without this write-back a subscriber's change would be lost, because the ref
            // parameter and e.handled are separate copies of an enum value. A handler that sets
            // e.handled to another tkMwBoolean value changes what the control reads when this
            // method returns.
            handled = e.handled;
        }
        public virtual void AfterDrawing(int hDC, int xMin, int xMax, int yMin, int yMax, ref MapWinGIS.tkMwBoolean handled)
        {
            _DMapEvents_AfterDrawingEvent e = new _DMapEvents_AfterDrawingEvent(hDC, xMin, xMax, yMin, yMax, handled);
            parent.RaiseOnAfterDrawing(parent, e);
            handled = e.handled;
        }
        public virtual void TilesLoaded(bool snapShot, string key, bool fromCache)
        {
            _DMapEvents_TilesLoadedEvent e = new _DMapEvents_TilesLoadedEvent(snapShot, key, fromCache);
            parent.RaiseOnTilesLoaded(parent, e);
        }
        public virtual void MeasuringChanged(MapWinGIS.tkMeasuringAction action)
        {
            _DMapEvents_MeasuringChangedEvent e = new _DMapEvents_MeasuringChangedEvent(action);
            parent.RaiseOnMeasuringChanged(parent, e);
        }
        /// <summary>
        /// Cancel makes the same round trip as handled in BeforeDrawing. All subscribers reached
        /// through this call share one argument object, so whichever writes e.cancel last decides
        /// the value copied back.
        /// </summary>
        public virtual void BeforeShapeEdit(int layerHandle, int shapeIndex, ref MapWinGIS.tkMwBoolean cancel)
        {
            _DMapEvents_BeforeShapeEditEvent e = new _DMapEvents_BeforeShapeEditEvent(layerHandle, shapeIndex, cancel);
            parent.RaiseOnBeforeShapeEdit(parent, e);
            cancel = e.cancel;
        }
        /// <summary>
        /// The Shape reference is handed to subscribers as received. Only cancel is copied back, so
        /// assigning a different Shape to e.shape does not reach the control.
        /// </summary>
        public virtual void ValidateShape(int layerHandle, MapWinGIS.Shape shape, ref MapWinGIS.tkMwBoolean cancel)
        {
            _DMapEvents_ValidateShapeEvent e = new _DMapEvents_ValidateShapeEvent(layerHandle, shape, cancel);
            parent.RaiseOnValidateShape(parent, e);
            cancel = e.cancel;
        }
        public virtual void AfterShapeEdit(MapWinGIS.tkUndoOperation operation, int layerHandle, int shapeIndex)
        {
            _DMapEvents_AfterShapeEditEvent e = new _DMapEvents_AfterShapeEditEvent(operation, layerHandle, shapeIndex);
            parent.RaiseOnAfterShapeEdit(parent, e);
        }
        /// <summary>
        /// The control's layerHandle arrives as the starting value, a subscriber may set
        /// e.layerHandle for the given projected coordinates, and the final field value replaces
        /// the ref argument.
        /// </summary>
        public virtual void ChooseLayer(double xProj, double yProj, ref int layerHandle)
        {
            _DMapEvents_ChooseLayerEvent e = new _DMapEvents_ChooseLayerEvent(xProj, yProj, layerHandle);
            parent.RaiseOnChooseLayer(parent, e);
            layerHandle = e.layerHandle;
        }
        public virtual void ShapeValidationFailed(string errorMessage)
        {
            _DMapEvents_ShapeValidationFailedEvent e = new _DMapEvents_ShapeValidationFailedEvent(errorMessage);
            parent.RaiseOnShapeValidationFailed(parent, e);
        }
        public virtual void BeforeDeleteShape(MapWinGIS.tkDeleteTarget target, ref MapWinGIS.tkMwBoolean cancel)
        {
            _DMapEvents_BeforeDeleteShapeEvent e = new _DMapEvents_BeforeDeleteShapeEvent(target, cancel);
            parent.RaiseOnBeforeDeleteShape(parent, e);
            cancel = e.cancel;
        }
        public virtual void ProjectionChanged()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnProjectionChanged(parent, e);
        }
        public virtual void UndoListChanged()
        {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnUndoListChanged(parent, e);
        }
        public virtual void SelectionChanged(int layerHandle)
        {
            _DMapEvents_SelectionChangedEvent e = new _DMapEvents_SelectionChangedEvent(layerHandle);
            parent.RaiseOnSelectionChanged(parent, e);
        }
        public virtual void ShapeIdentified(int layerHandle, int shapeIndex, double pointX, double pointY)
        {
            _DMapEvents_ShapeIdentifiedEvent e = new _DMapEvents_ShapeIdentifiedEvent(layerHandle, shapeIndex, pointX, pointY);
            parent.RaiseOnShapeIdentified(parent, e);
        }
        public virtual void LayerProjectionIsEmpty(int layerHandle, ref MapWinGIS.tkMwBoolean cancelAdding)
        {
            _DMapEvents_LayerProjectionIsEmptyEvent e = new _DMapEvents_LayerProjectionIsEmptyEvent(layerHandle, cancelAdding);
            parent.RaiseOnLayerProjectionIsEmpty(parent, e);
            cancelAdding = e.cancelAdding;
        }
        /// <summary>
        /// This is the only callback with two ref outputs. cancelAdding and reproject are copied
        /// back independently, so a subscriber may change one and leave the other at its incoming
        /// value.
        /// </summary>
        public virtual void ProjectionMismatch(int layerHandle, ref MapWinGIS.tkMwBoolean cancelAdding, ref MapWinGIS.tkMwBoolean reproject)
        {
            _DMapEvents_ProjectionMismatchEvent e = new _DMapEvents_ProjectionMismatchEvent(layerHandle, cancelAdding, reproject);
            parent.RaiseOnProjectionMismatch(parent, e);
            cancelAdding = e.cancelAdding;
            reproject = e.reproject;
        }
        public virtual void LayerReprojected(int layerHandle, bool success)
        {
            _DMapEvents_LayerReprojectedEvent e = new _DMapEvents_LayerReprojectedEvent(layerHandle, success);
            parent.RaiseOnLayerReprojected(parent, e);
        }
        public virtual void LayerAdded(int layerHandle)
        {
            _DMapEvents_LayerAddedEvent e = new _DMapEvents_LayerAddedEvent(layerHandle);
            parent.RaiseOnLayerAdded(parent, e);
        }
        public virtual void LayerRemoved(int layerHandle, bool fromRemoveAllLayers)
        {
            _DMapEvents_LayerRemovedEvent e = new _DMapEvents_LayerRemovedEvent(layerHandle, fromRemoveAllLayers);
            parent.RaiseOnLayerRemoved(parent, e);
        }
        public virtual void BackgroundLoadingStarted(int taskId, int layerHandle)
        {
            _DMapEvents_BackgroundLoadingStartedEvent e = new _DMapEvents_BackgroundLoadingStartedEvent(taskId, layerHandle);
            parent.RaiseOnBackgroundLoadingStarted(parent, e);
        }
        
        /// <summary>
        /// numFeatures and numLoaded are forwarded as received; no relation between them is checked
        /// here.
        /// </summary>
        public virtual void BackgroundLoadingFinished(int taskId, int layerHandle, int numFeatures, int numLoaded)
        {
            _DMapEvents_BackgroundLoadingFinishedEvent e = new _DMapEvents_BackgroundLoadingFinishedEvent(taskId, layerHandle, numFeatures, numLoaded);
            parent.RaiseOnBackgroundLoadingFinished(parent, e);
        }
        public virtual void GridOpened(int layerHandle, string gridFilename, int bandIndex, bool isUsingProxy)
        {
            _DMapEvents_GridOpenedEvent e = new _DMapEvents_GridOpenedEvent(layerHandle, gridFilename, bandIndex, isUsingProxy);
            parent.RaiseOnGridOpened(parent, e);
        }
        
        /// <summary>
        /// All five values, including scan0, travel as plain int and are neither validated nor
        /// converted.
        /// </summary>
        public virtual void OnDrawBackBuffer2(int height, int width, int stride, int pixelFormat, int scan0)
        {
            _DMapEvents_OnDrawBackBuffer2Event e = new _DMapEvents_OnDrawBackBuffer2Event(height, width, stride, pixelFormat, scan0);
            parent.RaiseOnOnDrawBackBuffer2(parent, e);
        }
        /// <summary>
        /// BeforeLayers and AfterLayers follow the same pattern as BeforeDrawing and AfterDrawing.
        /// Each has its own argument class and copies handled back the same way.
        /// </summary>
        public virtual void BeforeLayers(int hDC, int xMin, int xMax, int yMin, int yMax, ref MapWinGIS.tkMwBoolean handled)
        {
            _DMapEvents_BeforeLayersEvent e = new _DMapEvents_BeforeLayersEvent(hDC, xMin, xMax, yMin, yMax, handled);
            parent.RaiseOnBeforeLayers(parent, e);
            handled = e.handled;
        }
        public virtual void AfterLayers(int hDC, int xMin, int xMax, int yMin, int yMax, ref MapWinGIS.tkMwBoolean handled)
        {
            _DMapEvents_AfterLayersEvent e = new _DMapEvents_AfterLayersEvent(hDC, xMin, xMax, yMin, yMax, handled);
            parent.RaiseOnAfterLayers(parent, e);
            handled = e.handled;
        }
        public virtual void LayerReprojectedIncomplete(int layerHandle, int numReprojected, int numShapes)
        {
            _DMapEvents_LayerReprojectedIncompleteEvent e = new _DMapEvents_LayerReprojectedIncompleteEvent(layerHandle, numReprojected, numShapes);
            parent.RaiseOnLayerReprojectedIncomplete(parent, e);
        }
        /// <summary>
        /// The vertex coordinates are in-out: subscribers may edit e.pointX and e.pointY, and both
        /// are written back before returning. For example, a handler that changes e.pointX from
        /// 10.37 to 10.0 makes pointX 10.0 on return, while pointY keeps its incoming value unless
        /// it is also changed.
        /// </summary>
        public virtual void BeforeVertexDigitized(ref double pointX, ref double pointY)
        {
            _DMapEvents_BeforeVertexDigitizedEvent e = new _DMapEvents_BeforeVertexDigitizedEvent(pointX, pointY);
            parent.RaiseOnBeforeVertexDigitized(parent, e);
            pointX = e.pointX;
            pointY = e.pointY;
        }
    }
}
