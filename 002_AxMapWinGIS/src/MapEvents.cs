/*
 * Defines the payload classes and handler delegates for the map control's managed events. Each
 * argument class holds public fields filled once by a constructor that copies its parameters into
 * same-named fields. The constructors make no checks, so null strings, null Shape references and
 * any numeric values pass through unchanged. Because these are reference types with writable
 * fields, a handler that changes a field changes the one object the relay still holds. That is how
 * the classes with cancel, handled, layerHandle or point fields return decisions to the control.
 * The delegates pair an object sender with one of these classes.
 */
namespace AxMapWinGIS
{
    /// <summary>
    /// Carries the same taskId and layerHandle fields as the started payload below, plus two counts
    /// stored as given with no check relating them.
    /// </summary>
    public class _DMapEvents_BackgroundLoadingFinishedEvent
    {
        public int taskId;
        public int layerHandle;
        public int numFeatures;
        public int numLoaded;
        public _DMapEvents_BackgroundLoadingFinishedEvent(int taskId, int layerHandle, int numFeatures, int numLoaded)
        {
            this.taskId = taskId;
            this.layerHandle = layerHandle;
            this.numFeatures = numFeatures;
            this.numLoaded = numLoaded;
        }
    }

    public class _DMapEvents_BackgroundLoadingStartedEvent
    {
        public int taskId;
        public int layerHandle;
        public _DMapEvents_BackgroundLoadingStartedEvent(int taskId, int layerHandle)
        {
            this.taskId = taskId;
            this.layerHandle = layerHandle;
        }
    }

    /// <summary>
    /// filename is stored as received; nothing here rejects null or empty values.
    /// </summary>
    public class _DMapEvents_FileDroppedEvent
	{
		public string filename;
		public _DMapEvents_FileDroppedEvent(string filename)
		{
			this.filename = filename;
		}
	}

    public class _DMapEvents_LayerAddedEvent
    {
        public int layerHandle;
        public _DMapEvents_LayerAddedEvent(int layerHandle)
        {
            this.layerHandle = layerHandle;
        }
    }
    public class _DMapEvents_LayerRemovedEvent
	{
		public int layerHandle;
		public bool fromRemoveAllLayers;
		public _DMapEvents_LayerRemovedEvent(int layerHandle, bool fromRemoveAllLayers)
		{
			this.layerHandle = layerHandle;
			this.fromRemoveAllLayers = fromRemoveAllLayers;
		}
	}

    /// <summary>
    /// cancelAdding is in-out: its initial value comes from the control, and whatever a handler
    /// leaves in it is copied back by the relay. layerHandle is input only.
    /// </summary>
    public class _DMapEvents_LayerProjectionIsEmptyEvent
    {
        public int layerHandle;
        public MapWinGIS.tkMwBoolean cancelAdding;

        public _DMapEvents_LayerProjectionIsEmptyEvent(int layerHandle, MapWinGIS.tkMwBoolean cancelAdding)
        {
            this.layerHandle = layerHandle;
            this.cancelAdding = cancelAdding;
        }
    }

    public class _DMapEvents_LayerReprojectedEvent
	{
		public int layerHandle;
		public bool success;
		public _DMapEvents_LayerReprojectedEvent(int layerHandle, bool success)
		{
			this.layerHandle = layerHandle;
			this.success = success;
		}
	}

	/// <summary>
	/// For the drawing payloads, only handled is written back by the relay. Changes a handler makes
	/// to hDC or the four bounds are not returned to the control.
	/// </summary>
	public class _DMapEvents_AfterDrawingEvent
	{
		public int hDC;
		public int xMin;
		public int xMax;
		public int yMin;
		public int yMax;
		/// <summary>
		/// handled uses the control's tkMwBoolean enum rather than bool, so the relay can assign it
		/// straight to the ref parameter without conversion.
		/// </summary>
		public MapWinGIS.tkMwBoolean handled;
		
		public _DMapEvents_AfterDrawingEvent(int hDC, int xMin, int xMax, int yMin, int yMax, MapWinGIS.tkMwBoolean handled)
		{
			this.hDC = hDC;
			this.xMin = xMin;
			this.xMax = xMax;
			this.yMin = yMin;
			this.yMax = yMax;
			this.handled = handled;
		}
	}

	public class _DMapEvents_BeforeDrawingEvent
	{
		public int hDC;
		public int xMin;
		public int xMax;
		public int yMin;
		public int yMax;
		public MapWinGIS.tkMwBoolean handled;
		
		public _DMapEvents_BeforeDrawingEvent(int hDC, int xMin, int xMax, int yMin, int yMax, MapWinGIS.tkMwBoolean handled)
		{
			this.hDC = hDC;
			this.xMin = xMin;
			this.xMax = xMax;
			this.yMin = yMin;
			this.yMax = yMax;
			this.handled = handled;
		}
	}

	/// <summary>
	/// The MouseDown, MouseUp and MouseMove payloads have identical fields but stay separate
	/// classes so each event has its own delegate type. None of them is read back after raising.
	/// </summary>
	public class _DMapEvents_MouseDownEvent
	{
		public short button;
		public short shift;
		public int x;
		public int y;

		public _DMapEvents_MouseDownEvent(short button, short shift, int x, int y)
		{
			this.button = button;
			this.shift = shift;
			this.x = x;
			this.y = y;
		}
	}

	public class _DMapEvents_MouseUpEvent
	{
		public short button;
		public short shift;
		public int x;
		public int y;

		public _DMapEvents_MouseUpEvent(short button, short shift, int x, int y)
		{
			this.button = button;
			this.shift = shift;
			this.x = x;
			this.y = y;
		}
	}

	public class _DMapEvents_MouseMoveEvent
	{
		public short button;
		public short shift;
		public int x;
		public int y;

		public _DMapEvents_MouseMoveEvent(short button, short shift, int x, int y)
		{
			this.button = button;
			this.shift = shift;
			this.x = x;
			this.y = y;
		}
	}

	/// <summary>
	/// Fields are declared and assigned as left, right, bottom, top, matching the callback's
	/// parameter order. The drag payload below uses the same order.
	/// </summary>
	public class _DMapEvents_SelectBoxFinalEvent
	{
		public int left;
		public int right;
		public int bottom;
		public int top;

		public _DMapEvents_SelectBoxFinalEvent(int left, int right, int bottom, int top)
		{
			this.left = left;
			this.right = right;
			this.bottom = bottom;
			this.top = top;
		}
	}

	public class _DMapEvents_SelectBoxDragEvent
	{
		public int left;
		public int right;
		public int bottom;
		public int top;

		public _DMapEvents_SelectBoxDragEvent(int left, int right, int bottom, int top)
		{
			this.left = left;
			this.right = right;
			this.bottom = bottom;
			this.top = top;
		}
	}

    /// <summary>
    /// The constructor assigns numShapes before numReprojected. The order has no effect, since each
    /// field receives only its own parameter.
    /// </summary>
    public class _DMapEvents_LayerReprojectedIncompleteEvent
    {
        public int layerHandle;
        public int numReprojected;
        public int numShapes;

        public _DMapEvents_LayerReprojectedIncompleteEvent(int layerHandle, int numReprojected, int numShapes)
        {
            this.layerHandle = layerHandle;
            this.numShapes = numShapes;
            this.numReprojected = numReprojected;
        }
    }

	/// <summary>
	/// Like most payloads here, this one is one-way: the relay reads nothing back, so a handler
	/// that changes these fields does not affect the control.
	/// </summary>
	public class _DMapEvents_ShapeHighlightedEvent
	{
		public int layerHandle;
		public int shapeIndex;
		public _DMapEvents_ShapeHighlightedEvent(int layerHandle, int shapeIndex)
		{
			this.layerHandle = layerHandle;
			this.shapeIndex = shapeIndex;
		}
	}

	public class _DMapEvents_OnDrawBackBufferEvent
	{
		public int backBuffer;
		public _DMapEvents_OnDrawBackBufferEvent(int backBuffer)
		{
			this.backBuffer = backBuffer;
		}
	}

    /// <summary>
    /// Every field is a plain int copied from the callback, scan0 included; the class does no
    /// conversion or validation.
    /// </summary>
    public class _DMapEvents_OnDrawBackBuffer2Event
    {
        public int height;	
        public int width;	
        public int stride;  
        public int pixelFormat;
        public int scan0;

        public _DMapEvents_OnDrawBackBuffer2Event(int height, int width, int stride, int pixelFormat, int scan0)
        {
            this.height = height;
            this.width = width;
            this.stride = stride;
            this.pixelFormat = pixelFormat;
            this.scan0 = scan0;
        }
    }
	
    public class _DMapEvents_MeasuringChangedEvent
	{
		public MapWinGIS.tkMeasuringAction action;
		public _DMapEvents_MeasuringChangedEvent(MapWinGIS.tkMeasuringAction action)
		{
			this.action = action;
		}
	}

	/// <summary>
	/// key is stored as received, possibly null. snapShot and fromCache are independent flags, and
	/// none of the three is copied back.
	/// </summary>
	public class _DMapEvents_TilesLoadedEvent
	{
		public bool snapShot;
        public string key;
        public bool fromCache;

        public _DMapEvents_TilesLoadedEvent(bool snapShot, string key, bool fromCache)
		{
			this.snapShot = snapShot;
            this.key = key;
			this.fromCache = fromCache;
		}
	}

	public class _DMapEvents_MapStateEvent
	{
		public int layerHandle;
		public _DMapEvents_MapStateEvent(int layerHandle)
		{
			this.layerHandle = layerHandle;
		}
	}

	/// <summary>
	/// cancel is the only field copied back after raising. Changing layerHandle or shapeIndex does
	/// not redirect anything.
	/// </summary>
	public class _DMapEvents_BeforeShapeEditEvent
	{
		public int layerHandle;
		public int shapeIndex;
		public MapWinGIS.tkMwBoolean cancel;
		
		public _DMapEvents_BeforeShapeEditEvent(int layerHandle, int shapeIndex, MapWinGIS.tkMwBoolean cancel)
		{
			this.layerHandle = layerHandle;
			this.shapeIndex = shapeIndex;
			this.cancel = cancel;
		}
	}

	/// <summary>
	/// target is passed through as the control's tkDeleteTarget value; only cancel is copied back
	/// by the relay.
	/// </summary>
	public class _DMapEvents_BeforeDeleteShapeEvent
	{
		public MapWinGIS.tkDeleteTarget target;
		public MapWinGIS.tkMwBoolean cancel;

		public _DMapEvents_BeforeDeleteShapeEvent(MapWinGIS.tkDeleteTarget target, MapWinGIS.tkMwBoolean cancel)
		{
			this.target = target;
			this.cancel = cancel;
		}
	}

	/// <summary>
	/// shape holds the reference the control passed in, not a copy made here. cancel is the only
	/// field the relay reads afterwards.
	/// </summary>
	public class _DMapEvents_ValidateShapeEvent
	{
		public int layerHandle;
		public MapWinGIS.Shape shape;
		public MapWinGIS.tkMwBoolean cancel;
		public _DMapEvents_ValidateShapeEvent(int layerHandle, MapWinGIS.Shape shape, MapWinGIS.tkMwBoolean cancel)
		{
			this.layerHandle = layerHandle;
			this.shape = shape;
			this.cancel = cancel;
		}
	}

	public class _DMapEvents_AfterShapeEditEvent
	{
		public MapWinGIS.tkUndoOperation operation;
		public int layerHandle;
		public int shapeIndex;
		public _DMapEvents_AfterShapeEditEvent(MapWinGIS.tkUndoOperation operation, int layerHandle, int shapeIndex)
		{
			this.operation = operation;
			this.layerHandle = layerHandle;
			this.shapeIndex = shapeIndex;
		}
	}
	
	/// <summary>
	/// layerHandle is both input and output: it starts as the control's value and is copied back
	/// after handlers run. xProj and yProj are input only.
	/// </summary>
	public class _DMapEvents_ChooseLayerEvent
	{
		public double xProj;
		public double yProj;
		public int layerHandle;
		public _DMapEvents_ChooseLayerEvent(double xProj, double yProj, int layerHandle)
		{
			this.xProj = xProj;
			this.yProj = yProj;
			this.layerHandle = layerHandle;
		}

	}
	public class _DMapEvents_ShapeValidationFailedEvent
	{
		public string errorMessage;
		public _DMapEvents_ShapeValidationFailedEvent(string errorMessage)
		{
			this.errorMessage = errorMessage;
		}
	}

	public class _DMapEvents_SelectionChangedEvent
	{
		public int layerHandle;
		public _DMapEvents_SelectionChangedEvent(int layerHandle)
		{
			this.layerHandle = layerHandle;
		}
	}
	public class _DMapEvents_ShapeIdentifiedEvent
	{
		public int layerHandle;
		public int shapeIndex;
		public double pointX;
		public double pointY;
		public _DMapEvents_ShapeIdentifiedEvent(int layerHandle, int shapeIndex, double pointX, double pointY)
		{
			this.layerHandle = layerHandle;
			this.shapeIndex = shapeIndex;
			this.pointX = pointX;
			this.pointY = pointY;
		}
	}

     /// <summary>
     /// Carries two independent output flags, cancelAdding and reproject, and both are copied back
     /// after raising. layerHandle is input only.
     /// </summary>
     public class _DMapEvents_ProjectionMismatchEvent
	{
		public int layerHandle;
		public MapWinGIS.tkMwBoolean cancelAdding;
		public MapWinGIS.tkMwBoolean reproject;

		public _DMapEvents_ProjectionMismatchEvent(int layerHandle, MapWinGIS.tkMwBoolean cancelAdding, MapWinGIS.tkMwBoolean reproject)
		{
			this.layerHandle = layerHandle;
			this.cancelAdding = cancelAdding;
			this.reproject = reproject;
		}
	}

	/// <summary>
	/// gridFilename, bandIndex and isUsingProxy are stored exactly as received and are not read
	/// back.
	/// </summary>
	public class _DMapEvents_GridOpenedEvent
	{
		public int layerHandle;
		public string gridFilename;
		public int bandIndex;
		public bool isUsingProxy;
		public _DMapEvents_GridOpenedEvent (int layerHandle, string gridFilename, int bandIndex, bool isUsingProxy)
		{
			this.layerHandle = layerHandle;
			this.gridFilename = gridFilename;
			this.bandIndex = bandIndex;
			this.isUsingProxy = isUsingProxy;
		}

    }

    /// <summary>
    /// Same layout as the drawing payloads above, kept as a separate class per event; the relay
    /// copies only handled back.
    /// </summary>
    public class _DMapEvents_BeforeLayersEvent
    {
        public int hDC;
        public int xMin;
        public int xMax;
        public int yMin;
        public int yMax;
        public MapWinGIS.tkMwBoolean handled;
        
        public _DMapEvents_BeforeLayersEvent(int hDC, int xMin, int xMax, int yMin, int yMax, MapWinGIS.tkMwBoolean handled)
        {
            this.hDC = hDC;
            this.xMin = xMin;
            this.xMax = xMax;
            this.yMin = yMin;
            this.yMax = yMax;
            this.handled = handled;
        }
    }

    public class _DMapEvents_AfterLayersEvent
    {
        public int hDC;
        public int xMin;
        public int xMax;
        public int yMin;
        public int yMax;
        public MapWinGIS.tkMwBoolean handled;
        
        public _DMapEvents_AfterLayersEvent(int hDC, int xMin, int xMax, int yMin, int yMax, MapWinGIS.tkMwBoolean handled)
        {
            this.hDC = hDC;
            this.xMin = xMin;
            this.xMax = xMax;
            this.yMin = yMin;
            this.yMax = yMax;
            this.handled = handled;
        }
    }

    /// <summary>
    /// This is the only payload whose coordinate fields are outputs. Both pointX and pointY are
    /// copied back to the control, so a handler can replace the coordinates.
    /// </summary>
    public class _DMapEvents_BeforeVertexDigitizedEvent
    {
        public double pointX;
        public double pointY;

        public _DMapEvents_BeforeVertexDigitizedEvent(double pointX, double pointY)
        {
            this.pointX = pointX;
            this.pointY = pointY;
        }
    }

    /// <summary>
    /// Each delegate takes an object sender, which the relay sets to the AxMap, plus the matching
    /// argument class. Callbacks without payload have no delegate here because they use
    /// System.EventArgs.
    /// </summary>
    public delegate void _DMapEvents_AfterDrawingEventHandler(object sender, _DMapEvents_AfterDrawingEvent e);
    public delegate void _DMapEvents_AfterLayersEventHandler(object sender, _DMapEvents_AfterLayersEvent e);
    public delegate void _DMapEvents_AfterShapeEditEventHandler(object sender, _DMapEvents_AfterShapeEditEvent e);
    public delegate void _DMapEvents_BackgroundLoadingFinishedEventHandler(object sender, _DMapEvents_BackgroundLoadingFinishedEvent e);
    public delegate void _DMapEvents_BackgroundLoadingStartedEventHandler(object sender, _DMapEvents_BackgroundLoadingStartedEvent e);
    public delegate void _DMapEvents_BeforeDeleteShapeEventHandler(object sender, _DMapEvents_BeforeDeleteShapeEvent e);
    public delegate void _DMapEvents_BeforeDrawingEventHandler(object sender, _DMapEvents_BeforeDrawingEvent e);
    public delegate void _DMapEvents_BeforeLayersEventHandler(object sender, _DMapEvents_BeforeLayersEvent e);
    public delegate void _DMapEvents_BeforeShapeEditEventHandler(object sender, _DMapEvents_BeforeShapeEditEvent e);
    public delegate void _DMapEvents_BeforeVertexDigitizedEventHandler(object sender, _DMapEvents_BeforeVertexDigitizedEvent e);
    public delegate void _DMapEvents_ChooseLayerEventHandler(object sender, _DMapEvents_ChooseLayerEvent e);
    public delegate void _DMapEvents_FileDroppedEventHandler(object sender, _DMapEvents_FileDroppedEvent e);
    public delegate void _DMapEvents_GridOpenedEventHandler(object sender, _DMapEvents_GridOpenedEvent e);
    public delegate void _DMapEvents_LayerAddedEventHandler(object sender, _DMapEvents_LayerAddedEvent e);
    public delegate void _DMapEvents_LayerProjectionIsEmptyEventHandler(object sender, _DMapEvents_LayerProjectionIsEmptyEvent e);
    public delegate void _DMapEvents_LayerRemovedEventHandler(object sender, _DMapEvents_LayerRemovedEvent e);
    public delegate void _DMapEvents_LayerReprojectedEventHandler(object sender, _DMapEvents_LayerReprojectedEvent e);
    public delegate void _DMapEvents_LayerReprojectedIncompleteEventHandler(object sender, _DMapEvents_LayerReprojectedIncompleteEvent e);
    public delegate void _DMapEvents_MapStateEventHandler(object sender, _DMapEvents_MapStateEvent e);
    public delegate void _DMapEvents_MeasuringChangedEventHandler(object sender, _DMapEvents_MeasuringChangedEvent e);
    public delegate void _DMapEvents_MouseDownEventHandler(object sender, _DMapEvents_MouseDownEvent e);
    public delegate void _DMapEvents_MouseMoveEventHandler(object sender, _DMapEvents_MouseMoveEvent e);
    public delegate void _DMapEvents_MouseUpEventHandler(object sender, _DMapEvents_MouseUpEvent e);
    public delegate void _DMapEvents_OnDrawBackBuffer2EventHandler(object sender, _DMapEvents_OnDrawBackBuffer2Event e);
    public delegate void _DMapEvents_OnDrawBackBufferEventHandler(object sender, _DMapEvents_OnDrawBackBufferEvent e);
    public delegate void _DMapEvents_ProjectionMismatchEventHandler(object sender, _DMapEvents_ProjectionMismatchEvent e);
    public delegate void _DMapEvents_SelectBoxDragEventHandler(object sender, _DMapEvents_SelectBoxDragEvent e);
    public delegate void _DMapEvents_SelectBoxFinalEventHandler(object sender, _DMapEvents_SelectBoxFinalEvent e);
    public delegate void _DMapEvents_SelectionChangedEventHandler(object sender, _DMapEvents_SelectionChangedEvent e);
    public delegate void _DMapEvents_ShapeHighlightedEventHandler(object sender, _DMapEvents_ShapeHighlightedEvent e);
    public delegate void _DMapEvents_ShapeIdentifiedEventHandler(object sender, _DMapEvents_ShapeIdentifiedEvent e);
    public delegate void _DMapEvents_ShapeValidationFailedEventHandler(object sender, _DMapEvents_ShapeValidationFailedEvent e);
    public delegate void _DMapEvents_TilesLoadedEventHandler(object sender, _DMapEvents_TilesLoadedEvent e);
    public delegate void _DMapEvents_ValidateShapeEventHandler(object sender, _DMapEvents_ValidateShapeEvent e);
}
