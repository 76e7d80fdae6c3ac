/*
 * Exposes the map control's events as ordinary .NET events and gives each one an internal raise
 * method that passes its sender and event object, unchanged, to the handlers subscribed at that
 * moment. The event delegates are the only state kept, and no method checks or alters its
 * arguments. The raise methods are internal, so only code in this assembly can fire the events,
 * while any caller can subscribe. The calls need no particular order, and raising an event that
 * has no subscribers does nothing.
 */
namespace AxMapWinGIS
{
    using System;
    using System.Windows.Forms;

    /// <summary>
    /// The managed map control. AxMapEventMulticaster relays each event of the MapWinGIS control
    /// here through the RaiseOn... methods, which raise the matching .NET event with the sender
    /// and event object they are handed.
    /// </summary>
    public class AxMap : Control
    {
        /// <summary>
        /// Events with no arguments use the plain EventHandler and receive whatever EventArgs the
        /// caller passes. The rest use per-event delegate types whose event object, such as
        /// _DMapEvents_MouseDownEvent, the example reads as button, shift, x and y.
        /// </summary>
        public event EventHandler DblClick;
        /// <summary>
        /// Unlike the other events, these three end in Event. Control already declares MouseDown,
        /// MouseUp and MouseMove, and reusing those names would hide the inherited events.
        /// </summary>
        public event _DMapEvents_MouseDownEventHandler MouseDownEvent;
        public event _DMapEvents_MouseUpEventHandler MouseUpEvent;
        public event _DMapEvents_MouseMoveEventHandler MouseMoveEvent;
        public event _DMapEvents_FileDroppedEventHandler FileDropped;
        /// <summary>
        /// SelectBoxFinal and SelectBoxDrag carry the box as left, right, bottom and top, in the
        /// sink's order, which the example prints field by field.
        /// </summary>
        public event _DMapEvents_SelectBoxFinalEventHandler SelectBoxFinal;
        public event _DMapEvents_SelectBoxDragEventHandler SelectBoxDrag;
        public event EventHandler ExtentsChanged;
        public event _DMapEvents_MapStateEventHandler MapState;
        public event _DMapEvents_OnDrawBackBufferEventHandler OnDrawBackBuffer;
        public event _DMapEvents_ShapeHighlightedEventHandler ShapeHighlighted;
        public event _DMapEvents_BeforeDrawingEventHandler BeforeDrawing;
        public event _DMapEvents_AfterDrawingEventHandler AfterDrawing;
        public event _DMapEvents_TilesLoadedEventHandler TilesLoaded;
        public event _DMapEvents_MeasuringChangedEventHandler MeasuringChanged;
        public event _DMapEvents_BeforeShapeEditEventHandler BeforeShapeEdit;
        public event _DMapEvents_ValidateShapeEventHandler ValidateShape;
        public event _DMapEvents_AfterShapeEditEventHandler AfterShapeEdit;
        public event _DMapEvents_ChooseLayerEventHandler ChooseLayer;
        public event _DMapEvents_ShapeValidationFailedEventHandler ShapeValidationFailed;
        public event _DMapEvents_BeforeDeleteShapeEventHandler BeforeDeleteShape;
        public event EventHandler ProjectionChanged;
        public event EventHandler UndoListChanged;
        public event _DMapEvents_SelectionChangedEventHandler SelectionChanged;
        public event _DMapEvents_ShapeIdentifiedEventHandler ShapeIdentified;
        public event _DMapEvents_LayerProjectionIsEmptyEventHandler LayerProjectionIsEmpty;
        public event _DMapEvents_ProjectionMismatchEventHandler ProjectionMismatch;
        public event _DMapEvents_LayerReprojectedEventHandler LayerReprojected;
        public event _DMapEvents_LayerAddedEventHandler LayerAdded;
        public event _DMapEvents_LayerRemovedEventHandler LayerRemoved;
        public event _DMapEvents_BackgroundLoadingStartedEventHandler BackgroundLoadingStarted;
        public event _DMapEvents_BackgroundLoadingFinishedEventHandler BackgroundLoadingFinished;
        public event _DMapEvents_GridOpenedEventHandler GridOpened;
        public event _DMapEvents_OnDrawBackBuffer2EventHandler OnDrawBackBuffer2;
        public event _DMapEvents_BeforeLayersEventHandler BeforeLayers;
        public event _DMapEvents_AfterLayersEventHandler AfterLayers;
        public event _DMapEvents_LayerReprojectedIncompleteEventHandler LayerReprojectedIncomplete;
        public event _DMapEvents_BeforeVertexDigitizedEventHandler BeforeVertexDigitized;

        /// <summary>
        /// Each raise method reads the event field once through ?., so a handler removed on another
        /// thread between the null test and the call cannot cause a NullReferenceException. With no
        /// handler attached, the call does nothing.
        /// </summary>
        internal void RaiseOnDblClick(object sender, EventArgs e)
        {
            // Handlers run in the order they were added. If one throws, the exception leaves the
            // raise method at the caller, and the handlers after it in the list are not run.
            DblClick?.Invoke(sender, e);
        }
        /// <summary>
        /// The sender is forwarded as given rather than replaced with this, so handlers see
        /// whatever object the caller names; the example prints whether that object is the map.
        /// </summary>
        internal void RaiseOnMouseDownEvent(object sender, _DMapEvents_MouseDownEvent e)
        {
            MouseDownEvent?.Invoke(sender, e);
        }
        internal void RaiseOnMouseUpEvent(object sender, _DMapEvents_MouseUpEvent e)
        {
            MouseUpEvent?.Invoke(sender, e);
        }
        internal void RaiseOnMouseMoveEvent(object sender, _DMapEvents_MouseMoveEvent e)
        {
            MouseMoveEvent?.Invoke(sender, e);
        }
        internal void RaiseOnFileDropped(object sender, _DMapEvents_FileDroppedEvent e)
        {
            FileDropped?.Invoke(sender, e);
        }
        internal void RaiseOnSelectBoxFinal(object sender, _DMapEvents_SelectBoxFinalEvent e)
        {
            SelectBoxFinal?.Invoke(sender, e);
        }
        internal void RaiseOnSelectBoxDrag(object sender, _DMapEvents_SelectBoxDragEvent e)
        {
            SelectBoxDrag?.Invoke(sender, e);
        }
        internal void RaiseOnExtentsChanged(object sender, EventArgs e)
        {
            ExtentsChanged?.Invoke(sender, e);
        }
        internal void RaiseOnMapState(object sender, _DMapEvents_MapStateEvent e)
        {
            MapState?.Invoke(sender, e);
        }
        /// <summary>
        /// The name doubles "On" because the event is itself called OnDrawBackBuffer, and
        /// RaiseOnOnDrawBackBuffer2 follows the same rule.
        /// </summary>
        internal void RaiseOnOnDrawBackBuffer(object sender, _DMapEvents_OnDrawBackBufferEvent e)
        {
            OnDrawBackBuffer?.Invoke(sender, e);
        }
        internal void RaiseOnShapeHighlighted(object sender, _DMapEvents_ShapeHighlightedEvent e)
        {
            ShapeHighlighted?.Invoke(sender, e);
        }
        internal void RaiseOnBeforeDrawing(object sender, _DMapEvents_BeforeDrawingEvent e)
        {
            BeforeDrawing?.Invoke(sender, e);
        }
        internal void RaiseOnAfterDrawing(object sender, _DMapEvents_AfterDrawingEvent e)
        {
            AfterDrawing?.Invoke(sender, e);
        }
        internal void RaiseOnTilesLoaded(object sender, _DMapEvents_TilesLoadedEvent e)
        {
            TilesLoaded?.Invoke(sender, e);
        }
        internal void RaiseOnMeasuringChanged(object sender, _DMapEvents_MeasuringChangedEvent e)
        {
            MeasuringChanged?.Invoke(sender, e);
        }
        internal void RaiseOnBeforeShapeEdit(object sender, _DMapEvents_BeforeShapeEditEvent e)
        {
            BeforeShapeEdit?.Invoke(sender, e);
        }
        /// <summary>
        /// The sink's ValidateShape receives a Shape, and this method passes its event object on
        /// without reading it, so what it holds reaches handlers untouched.
        /// </summary>
        internal void RaiseOnValidateShape(object sender, _DMapEvents_ValidateShapeEvent e)
        {
            ValidateShape?.Invoke(sender, e);
        }
        internal void RaiseOnAfterShapeEdit(object sender, _DMapEvents_AfterShapeEditEvent e)
        {
            AfterShapeEdit?.Invoke(sender, e);
        }
        internal void RaiseOnChooseLayer(object sender, _DMapEvents_ChooseLayerEvent e)
        {
            ChooseLayer?.Invoke(sender, e);
        }
        internal void RaiseOnShapeValidationFailed(object sender, _DMapEvents_ShapeValidationFailedEvent e)
        {
            ShapeValidationFailed?.Invoke(sender, e);
        }
        internal void RaiseOnBeforeDeleteShape(object sender, _DMapEvents_BeforeDeleteShapeEvent e)
        {
            BeforeDeleteShape?.Invoke(sender, e);
        }
        /// <summary>
        /// ProjectionChanged and UndoListChanged, like DblClick and ExtentsChanged, use
        /// EventHandler, matching the sink methods that take no parameters.
        /// </summary>
        internal void RaiseOnProjectionChanged(object sender, EventArgs e)
        {
            ProjectionChanged?.Invoke(sender, e);
        }
        internal void RaiseOnUndoListChanged(object sender, EventArgs e)
        {
            UndoListChanged?.Invoke(sender, e);
        }
        internal void RaiseOnSelectionChanged(object sender, _DMapEvents_SelectionChangedEvent e)
        {
            SelectionChanged?.Invoke(sender, e);
        }
        internal void RaiseOnShapeIdentified(object sender, _DMapEvents_ShapeIdentifiedEvent e)
        {
            ShapeIdentified?.Invoke(sender, e);
        }
        internal void RaiseOnLayerProjectionIsEmpty(object sender, _DMapEvents_LayerProjectionIsEmptyEvent e)
        {
            LayerProjectionIsEmpty?.Invoke(sender, e);
        }
        internal void RaiseOnProjectionMismatch(object sender, _DMapEvents_ProjectionMismatchEvent e)
        {
            ProjectionMismatch?.Invoke(sender, e);
        }
        internal void RaiseOnLayerReprojected(object sender, _DMapEvents_LayerReprojectedEvent e)
        {
            LayerReprojected?.Invoke(sender, e);
        }
        internal void RaiseOnLayerAdded(object sender, _DMapEvents_LayerAddedEvent e)
        {
            LayerAdded?.Invoke(sender, e);
        }
        internal void RaiseOnLayerRemoved(object sender, _DMapEvents_LayerRemovedEvent e)
        {
            LayerRemoved?.Invoke(sender, e);
        }
        /// <summary>
        /// BackgroundLoadingStarted and BackgroundLoadingFinished are raised independently; this
        /// class neither pairs them nor keeps task ids between the two calls.
        /// </summary>
        internal void RaiseOnBackgroundLoadingStarted(object sender, _DMapEvents_BackgroundLoadingStartedEvent e)
        {
            BackgroundLoadingStarted?.Invoke(sender, e);
        }
        internal void RaiseOnBackgroundLoadingFinished(object sender, _DMapEvents_BackgroundLoadingFinishedEvent e)
        {
            BackgroundLoadingFinished?.Invoke(sender, e);
        }
        internal void RaiseOnGridOpened(object sender, _DMapEvents_GridOpenedEvent e)
        {
            GridOpened?.Invoke(sender, e);
        }
        internal void RaiseOnOnDrawBackBuffer2(object sender, _DMapEvents_OnDrawBackBuffer2Event e)
        {
            OnDrawBackBuffer2?.Invoke(sender, e);
        }
        internal void RaiseOnBeforeLayers(object sender, _DMapEvents_BeforeLayersEvent e)
        {
            BeforeLayers?.Invoke(sender, e);
        }
        internal void RaiseOnAfterLayers(object sender, _DMapEvents_AfterLayersEvent e)
        {
            AfterLayers?.Invoke(sender, e);
        }
        internal void RaiseOnLayerReprojectedIncomplete(object sender, _DMapEvents_LayerReprojectedIncompleteEvent e)
        {
            LayerReprojectedIncomplete?.Invoke(sender, e);
        }
        /// <summary>
        /// A new event follows the same pair of members: a public event declaration with the others
        /// above and an internal RaiseOn method that forwards sender and e. No other registration
        /// exists in this class.
        /// </summary>
        internal void RaiseOnBeforeVertexDigitized(object sender, _DMapEvents_BeforeVertexDigitizedEvent e)
        {
            BeforeVertexDigitized?.Invoke(sender, e);
        }
    }
}
