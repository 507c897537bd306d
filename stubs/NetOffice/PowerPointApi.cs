// Stand-in for PowerPoint's object model as NetOffice wraps it: presentations held in memory, with
// only the members that the add-in uses, plus internal members through which the host program in
// stubs/PowerPoint does PowerPoint's own part (opening, saving, the slide show). The enum values
// are PowerPoint's own.
using System;
using System.Collections;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using NetOffice.OfficeApi.Enums;
using NetOffice.PowerPointApi.Enums;

namespace NetOffice.PowerPointApi.Enums
{
    public enum PpSlideLayout
    {
        ppLayoutTitleOnly = 11,
        ppLayoutBlank = 12,
        ppLayoutCustom = 32,
    }

    public enum PpViewType
    {
        ppViewSlide = 1,
        ppViewNotesPage = 3,
        ppViewOutline = 6,
        ppViewSlideSorter = 7,
        ppViewNormal = 9,
    }

    public enum PpSelectionType
    {
        ppSelectionNone = 0,
        ppSelectionSlides = 1,
    }
}

namespace NetOffice.PowerPointApi
{
    public delegate void Application_PresentationSaveEventHandler(Presentation Pres);

    public delegate void Application_PresentationOpenEventHandler(Presentation Pres);

    public delegate void Application_SlideShowBeginEventHandler(SlideShowWindow Wn);

    public delegate void Application_SlideShowNextSlideEventHandler(SlideShowWindow Wn);

    public delegate void Application_SlideShowEndEventHandler(Presentation Pres);

    /// <summary>The running PowerPoint. The latest one created is the active instance until it quits.</summary>
    public class Application
    {
        private static Application _activeInstance;

        public Application()
        {
            Presentations = new Presentations(this);
            _activeInstance = this;
        }

        public static Application GetActiveInstance()
        {
            return _activeInstance;
        }

        public string Version { get { return "16.0"; } }

        public Presentations Presentations { get; private set; }

        public DocumentWindow ActiveWindow { get; private set; }

        public Presentation ActivePresentation { get { return ActiveWindow.Presentation; } }

        public event Application_PresentationSaveEventHandler PresentationSaveEvent;

        public event Application_PresentationOpenEventHandler PresentationOpenEvent;

        public event Application_SlideShowBeginEventHandler SlideShowBeginEvent;

        public event Application_SlideShowNextSlideEventHandler SlideShowNextSlideEvent;

        public event Application_SlideShowEndEventHandler SlideShowEndEvent;

        public void Quit()
        {
            if (_activeInstance == this) _activeInstance = null;
        }

        /// <summary>Opens a window on the presentation, showing its first slide, and makes it active.</summary>
        internal void Activate(Presentation pres)
        {
            ActiveWindow = new DocumentWindow(pres);
        }

        internal void OnPresentationSave(Presentation pres) { if (PresentationSaveEvent != null) PresentationSaveEvent(pres); }

        internal void OnPresentationOpen(Presentation pres) { if (PresentationOpenEvent != null) PresentationOpenEvent(pres); }

        internal void OnSlideShowBegin(SlideShowWindow wn) { if (SlideShowBeginEvent != null) SlideShowBeginEvent(wn); }

        internal void OnSlideShowNextSlide(SlideShowWindow wn) { if (SlideShowNextSlideEvent != null) SlideShowNextSlideEvent(wn); }

        internal void OnSlideShowEnd(Presentation pres) { if (SlideShowEndEvent != null) SlideShowEndEvent(pres); }
    }

    /// <summary>A list with PowerPoint's 1-based items.</summary>
    public abstract class OneBasedCollection<T> : IEnumerable
    {
        internal readonly List<T> Items = new List<T>();

        public int Count { get { return Items.Count; } }

        public T this[int index] { get { return Items[index - 1]; } }

        public IEnumerator GetEnumerator()
        {
            return Items.GetEnumerator();
        }
    }

    public class Presentations : OneBasedCollection<Presentation>
    {
        private readonly Application _application;

        internal Presentations(Application application)
        {
            _application = application;
        }

        /// <summary>A new presentation with no slides, not yet shown in a window.</summary>
        internal Presentation Add()
        {
            var pres = new Presentation(_application);
            Items.Add(pres);
            return pres;
        }
    }

    public class Presentation
    {
        internal Presentation(Application application)
        {
            Application = application;
            Slides = new Slides(this);
            SlideMaster = new Master();
            Path = string.Empty;
        }

        public Application Application { get; private set; }

        public Slides Slides { get; private set; }

        /// <summary>The folder it was saved in, without a closing separator; empty before the first save.</summary>
        public string Path { get; internal set; }

        public Master SlideMaster { get; private set; }
    }

    /// <summary>The slide master; its size is the slide size in points.</summary>
    public class Master
    {
        public float Width { get { return 960; } }

        public float Height { get { return 540; } }
    }

    public class Slides : OneBasedCollection<Slide>
    {
        private readonly Presentation _presentation;

        internal Slides(Presentation presentation)
        {
            _presentation = presentation;
        }

        /// <summary>Inserts a slide at index; a title-only slide starts with its title placeholder.</summary>
        public Slide Add(int index, PpSlideLayout layout)
        {
            var slide = new Slide(_presentation);
            if (layout == PpSlideLayout.ppLayoutTitleOnly)
            {
                slide.Shapes.Items.Add(new Shape(MsoShapeType.msoPlaceholder, null) { Width = 880, Height = 70, Left = 40, Top = 20 });
            }
            Items.Insert(index - 1, slide);
            return slide;
        }
    }

    public class Slide
    {
        private readonly Presentation _presentation;

        internal Slide(Presentation presentation)
        {
            _presentation = presentation;
            Shapes = new Shapes();
        }

        public Shapes Shapes { get; private set; }

        public int SlideIndex { get { return _presentation.Slides.Items.IndexOf(this) + 1; } }

        /// <summary>Shows this slide in the active window.</summary>
        public void Select()
        {
            _presentation.Application.ActiveWindow.View.Slide = this;
        }
    }

    public class Shapes : OneBasedCollection<Shape>
    {
        /// <summary>
        /// Adds an ActiveX control, created by its class name as PowerPoint creates a control by
        /// its ProgId. The new shape has no object verbs.
        /// </summary>
        public Shape AddOLEObject(float Left, float Top, float Width, float Height, string ClassName)
        {
            var shape = new Shape(MsoShapeType.msoOLEControlObject, ClassName) { Left = Left, Top = Top, Width = Width, Height = Height };
            Items.Add(shape);
            return shape;
        }

        /// <summary>The title placeholder; an error where the slide has none.</summary>
        public Shape Title
        {
            get
            {
                foreach (Shape shape in Items)
                {
                    if (shape.Type == MsoShapeType.msoPlaceholder) return shape;
                }
                throw new InvalidOperationException("The slide has no title.");
            }
        }
    }

    public class Shape
    {
        /// <summary>A shape of the type; a control shape gets its control created by ProgId.</summary>
        internal Shape(MsoShapeType type, string progId)
        {
            Type = type;
            Tags = new Tags();
            TextFrame = new TextFrame();
            Visible = true;
            if (type == MsoShapeType.msoOLEControlObject)
            {
                OLEFormat = new OLEFormat(progId, Interaction.CreateObject(progId));
            }
        }

        public MsoShapeType Type { get; private set; }

        public OLEFormat OLEFormat { get; private set; }

        public Tags Tags { get; private set; }

        public TextFrame TextFrame { get; private set; }

        public float Left { get; set; }

        public float Top { get; set; }

        public float Width { get; set; }

        public float Height { get; set; }

        public bool Visible { get; set; }

        /// <summary>The object that NetOffice wraps: here the shape itself.</summary>
        public object UnderlyingObject { get { return this; } }
    }

    public class OLEFormat
    {
        internal OLEFormat(string progId, object control)
        {
            ProgId = progId;
            Object = control;
            ObjectVerbs = new ObjectVerbs();
        }

        public string ProgId { get; private set; }

        public ObjectVerbs ObjectVerbs { get; private set; }

        /// <summary>The control itself.</summary>
        public object Object { get; private set; }
    }

    /// <summary>The verbs of an embedded object; the controls here have none.</summary>
    public class ObjectVerbs : OneBasedCollection<string>
    {
    }

    /// <summary>Named string values kept with a shape; names are upper case, as in PowerPoint.</summary>
    public class Tags
    {
        private readonly List<KeyValuePair<string, string>> _items = new List<KeyValuePair<string, string>>();

        public int Count { get { return _items.Count; } }

        /// <summary>Adds the tag, replacing one of the same name.</summary>
        public void Add(string Name, string Value)
        {
            Delete(Name);
            _items.Add(new KeyValuePair<string, string>(Name.ToUpperInvariant(), Value));
        }

        public void Delete(string Name)
        {
            _items.RemoveAll(tag => tag.Key == Name.ToUpperInvariant());
        }

        /// <summary>The value of the named tag, "" when there is none.</summary>
        public string Item(string Name)
        {
            foreach (var tag in _items)
            {
                if (tag.Key == Name.ToUpperInvariant()) return tag.Value;
            }
            return string.Empty;
        }

        public string Name(int Index) { return _items[Index - 1].Key; }

        public string Value(int Index) { return _items[Index - 1].Value; }
    }

    public class TextFrame
    {
        internal TextFrame()
        {
            TextRange = new TextRange();
        }

        public TextRange TextRange { get; private set; }
    }

    public class TextRange
    {
        public string Text { get; set; }
    }

    /// <summary>The window that shows a presentation in normal view.</summary>
    public class DocumentWindow
    {
        internal DocumentWindow(Presentation pres)
        {
            Presentation = pres;
            View = new View { Type = PpViewType.ppViewNormal, Slide = pres.Slides.Count > 0 ? pres.Slides[1] : null };
            Panes = new Panes();
        }

        public Presentation Presentation { get; private set; }

        public View View { get; private set; }

        public Panes Panes { get; private set; }

        /// <summary>The slide shown in the view, as a selection of slides.</summary>
        public Selection Selection { get { return new Selection(View.Slide); } }
    }

    public class View
    {
        public PpViewType Type { get; internal set; }

        public Slide Slide { get; internal set; }
    }

    /// <summary>The window's panes: outline, slide and notes.</summary>
    public class Panes
    {
        public Pane this[int index] { get { return new Pane(); } }
    }

    public class Pane
    {
        /// <summary>Gives the pane the focus; a window held in memory has none to move.</summary>
        public void Activate()
        {
        }
    }

    public class Selection
    {
        internal Selection(Slide slide)
        {
            SlideRange = new SlideRange(slide);
        }

        public PpSelectionType Type { get { return PpSelectionType.ppSelectionSlides; } }

        public SlideRange SlideRange { get; private set; }
    }

    public class SlideRange : OneBasedCollection<Slide>
    {
        internal SlideRange(Slide slide)
        {
            Items.Add(slide);
        }

        public int SlideIndex { get { return Items[0].SlideIndex; } }
    }

    /// <summary>The window of a running slide show.</summary>
    public class SlideShowWindow
    {
        internal SlideShowWindow(Application application, Slide slide)
        {
            Application = application;
            View = new SlideShowView { Slide = slide };
        }

        public Application Application { get; private set; }

        public SlideShowView View { get; private set; }
    }

    public class SlideShowView
    {
        public Slide Slide { get; internal set; }
    }
}
