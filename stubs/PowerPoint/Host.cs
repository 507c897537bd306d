// Stand-in for PowerPoint, the host program that loads the COM add-in, which can't be run here. It
// does PowerPoint's part and no more: it creates the add-in by its ProgId, connects it, builds the
// ribbon from the add-in's ribbon XML, and then runs commands, one a line, that open, save and
// show presentations held in memory through the stand-in object model of stubs/NetOffice. A
// presentation is saved as plain XML.
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using Microsoft.VisualBasic;
using NetOffice.OfficeApi;
using NetOffice.OfficeApi.Enums;
using NetOffice.PowerPointApi;
using NetOffice.PowerPointApi.Enums;
using NetOffice.PowerPointApi.Tools;
using NetOffice.Tools;
using TLMVIEWPRESENTATIONLib;

namespace PowerPoint
{
    public class Host
    {
        /// <summary>
        /// Has no members, so an add-in handed this in onLoad cannot ask for the ribbon to be
        /// redrawn, unlike Office's ribbon object, whose Invalidate makes Office call the get
        /// callbacks again; here each button's getImage runs only once, at startup.
        /// </summary>
        private class RibbonUI : IRibbonUI
        {
        }

        /// <summary>
        /// Carries nothing, unlike the control Office passes to ribbon callbacks, which gives the
        /// element's id and tag; so an onAction or getImage callback here cannot tell which button
        /// called it.
        /// </summary>
        private class RibbonControl : IRibbonControl
        {
        }

        private readonly TextWriter _out;
        private readonly XElement _ribbon;
        private SlideShowWindow _show;

        /// <summary>Starts PowerPoint with the add-in of that ProgId, writing what it shows to output.</summary>
        public Host(string progId, TextWriter output)
        {
            _out = output;
            Application = new NetOffice.PowerPointApi.Application();
            Addin = (COMAddin)Interaction.CreateObject(progId);
            Addin.Connect(Application);
            string customUI = Addin.GetCustomUI("Microsoft.PowerPoint.Presentation");
            if (customUI != null)
            {
                _ribbon = XElement.Parse(customUI);
                Callback(_ribbon, "onLoad", new RibbonUI());
                foreach (XElement button in _ribbon.Descendants().Where(e => e.Name.LocalName == "button"))
                {
                    var image = (Image)Callback(button, "getImage", new RibbonControl());
                    _out.WriteLine("button {0} '{1}' image {2}", (string)button.Attribute("id"), (string)button.Attribute("label"), image == null ? "none" : image.Width + "x" + image.Height);
                }
            }
            Addin.StartupComplete();
        }

        public NetOffice.PowerPointApi.Application Application { get; private set; }

        public COMAddin Addin { get; private set; }

        /// <summary>Calls the add-in's method that the ribbon element's attribute names.</summary>
        private object Callback(XElement element, string attribute, object argument)
        {
            string name = (string)element.Attribute(attribute);
            // Finds the callback by name among the add-in's public methods through reflection,
            // where Office reaches it through the add-in's IDispatch.
            return name == null ? null : Addin.GetType().GetMethod(name).Invoke(Addin, new[] { argument });
        }

        /// <summary>Runs one command; false once the command is quit.</summary>
        public bool Execute(string line)
        {
            string[] words = line.Trim().Split(new[] { ' ' }, 2);
            string argument = words.Length > 1 ? words[1] : string.Empty;
            try
            {
                switch (words[0])
                {
                    case "":
                        break;
                    case "new":
                        Presentation pres = Application.Presentations.Add();
                        pres.Slides.Add(1, PpSlideLayout.ppLayoutBlank);
                        Application.Activate(pres);
                        break;
                    case "save":
                        Save(argument);
                        break;
                    case "open":
                        Open(argument);
                        break;
                    case "slide":
                        Application.ActiveWindow.View.Slide = Application.ActivePresentation.Slides[int.Parse(argument)];
                        break;
                    case "click":
                        XElement button = _ribbon.Descendants().First(e => e.Name.LocalName == "button" && (string)e.Attribute("id") == argument);
                        Callback(button, "onAction", new RibbonControl());
                        break;
                    case "show":
                        _show = new SlideShowWindow(Application, Application.ActivePresentation.Slides[1]);
                        Application.OnSlideShowBegin(_show);
                        Application.OnSlideShowNextSlide(_show);
                        break;
                    case "next":
                        _show.View.Slide = Application.ActivePresentation.Slides[_show.View.Slide.SlideIndex + 1];
                        Application.OnSlideShowNextSlide(_show);
                        break;
                    case "end":
                        _show = null;
                        Application.OnSlideShowEnd(Application.ActivePresentation);
                        break;
                    case "register":
                        Register();
                        break;
                    case "list":
                        List();
                        break;
                    case "quit":
                        Addin.Disconnect(ext_DisconnectMode.ext_dm_HostShutdown);
                        Application.Quit();
                        return false;
                    default:
                        _out.WriteLine("unknown command: {0}", words[0]);
                        break;
                }
            }
            catch (Exception exception)
            {
                _out.WriteLine("error: {0}", (exception.InnerException ?? exception).Message);
            }
            return true;
        }

        private static string Number(float value)
        {
            return value.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>The shape's timeline control, null where it holds none.</summary>
        private static _DTLMViewPresentation TimelineControl(Shape shape)
        {
            return shape.OLEFormat == null ? null : shape.OLEFormat.Object as _DTLMViewPresentation;
        }

        /// <summary>
        /// Saves the presentation as XML: each shape with its tags, and each timeline control with its
        /// own state, its focus effect and step mode, as PowerPoint keeps an embedded control's state.
        /// </summary>
        private void Save(string file)
        {
            Presentation pres = Application.ActivePresentation;
            Application.OnPresentationSave(pres);
            // Only the focus effect and step mode of a timeline control are kept, read through its
            // getters, where PowerPoint stores an embedded ActiveX control's whole persisted
            // state; so the control's file, chart id and draw mode are not restored by Open here.
            new XElement("presentation", pres.Slides.Cast<Slide>().Select(slide => new XElement("slide", slide.Shapes.Cast<Shape>().Select(shape =>
                new XElement("shape",
                    new XAttribute("type", shape.Type),
                    new XAttribute("progId", shape.OLEFormat == null ? string.Empty : shape.OLEFormat.ProgId),
                    new XAttribute("left", Number(shape.Left)),
                    new XAttribute("top", Number(shape.Top)),
                    new XAttribute("width", Number(shape.Width)),
                    new XAttribute("height", Number(shape.Height)),
                    new XAttribute("visible", shape.Visible),
                    new XAttribute("text", shape.TextFrame.TextRange.Text ?? string.Empty),
                    TimelineControl(shape) is _DTLMViewPresentation control ? new[] { new XAttribute("focusEffect", control.GetFocusEffect()), new XAttribute("stepMode", control.GetStepMode()) } : null,
                    Enumerable.Range(1, shape.Tags.Count).Select(i => new XElement("tag", new XAttribute("name", shape.Tags.Name(i)), new XAttribute("value", shape.Tags.Value(i))))))))).Save(file);
            pres.Path = Path.GetDirectoryName(Path.GetFullPath(file));
            _out.WriteLine("saved {0}", file);
        }

        /// <summary>Opens a saved presentation, handing each timeline control its saved state.</summary>
        private void Open(string file)
        {
            XElement saved = XElement.Load(file);
            Presentation pres = Application.Presentations.Add();
            pres.Path = Path.GetDirectoryName(Path.GetFullPath(file));
            foreach (XElement slideElement in saved.Elements("slide"))
            {
                Slide slide = pres.Slides.Add(pres.Slides.Count + 1, PpSlideLayout.ppLayoutBlank);
                foreach (XElement element in slideElement.Elements("shape"))
                {
                    var type = (MsoShapeType)Enum.Parse(typeof(MsoShapeType), (string)element.Attribute("type"));
                    var shape = new Shape(type, (string)element.Attribute("progId"))
                    {
                        Left = (float)element.Attribute("left"),
                        Top = (float)element.Attribute("top"),
                        Width = (float)element.Attribute("width"),
                        Height = (float)element.Attribute("height"),
                        Visible = (bool)element.Attribute("visible"),
                    };
                    shape.TextFrame.TextRange.Text = (string)element.Attribute("text");
                    foreach (XElement tag in element.Elements("tag"))
                    {
                        shape.Tags.Add((string)tag.Attribute("name"), (string)tag.Attribute("value"));
                    }
                    _DTLMViewPresentation control = TimelineControl(shape);
                    if (control != null && element.Attribute("focusEffect") != null)
                    {
                        control.SetFocusEffect((string)element.Attribute("focusEffect"));
                        control.SetStepMode((string)element.Attribute("stepMode"));
                    }
                    slide.Shapes.Items.Add(shape);
                }
            }
            Application.Activate(pres);
            _out.WriteLine("opened {0}", file);
            Application.OnPresentationOpen(pres);
        }

        /// <summary>Registers the add-in as regasm does, through its ComRegisterFunction.</summary>
        private void Register()
        {
            // Only the add-in's ComRegisterFunction methods run, on its type and each base type;
            // unlike regasm, no CLSID or ProgId keys are written for the class itself.
            Type type = Addin.GetType();
            for (Type declaring = type; declaring != null; declaring = declaring.BaseType)
            {
                foreach (MethodInfo method in declaring.GetMethods(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Static | BindingFlags.DeclaredOnly))
                {
                    if (method.IsDefined(typeof(ComRegisterFunctionAttribute), false))
                    {
                        method.Invoke(null, new object[] { type });
                    }
                }
            }
            _out.WriteLine("ran the registration of {0}", type.FullName);
        }

        private void List()
        {
            foreach (Slide slide in Application.ActivePresentation.Slides)
            {
                _out.WriteLine("slide {0}{1}", slide.SlideIndex, Application.ActiveWindow.View.Slide == slide ? " (current)" : string.Empty);
                foreach (Shape shape in slide.Shapes)
                {
                    _out.WriteLine("  {0} {1} {2}x{3}{4}{5}", shape.Type, shape.OLEFormat == null ? "'" + shape.TextFrame.TextRange.Text + "'" : shape.OLEFormat.ProgId,
                        Number(shape.Width), Number(shape.Height), shape.Visible ? string.Empty : " hidden",
                        string.Concat(Enumerable.Range(1, shape.Tags.Count).Select(i => " " + shape.Tags.Name(i) + "=" + shape.Tags.Value(i))));
                    if (shape.OLEFormat != null)
                    {
                        _out.WriteLine("    {0}", shape.OLEFormat.Object);
                    }
                }
            }
        }
    }
}
