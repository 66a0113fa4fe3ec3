using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using CaptureHButtonsControl;

namespace DesignerExample
{
    /// <summary>
    /// Does a forms designer's part: hosts the design-time CaptureHButtons on a form and destroys it.
    /// </summary>
    class Program
    {
        static void Main()
        {
            using (DesignSurface surface = new DesignSurface())
            {
                surface.BeginLoad(typeof(Form));
                IDesignerHost host = (IDesignerHost)surface.GetService(typeof(IDesignerHost));
                CaptureHButtons component = (CaptureHButtons)host.CreateComponent(typeof(CaptureHButtons), "captureHButtons1");

                Console.WriteLine("Site: " + component.Site.Name);
                foreach (Attribute attribute in TypeDescriptor.GetAttributes(component))
                {
                    ToolboxItemFilterAttribute filter = attribute as ToolboxItemFilterAttribute;
                    if (filter != null)
                    {
                        Console.WriteLine("Toolbox filter: " + filter.FilterString + " (" + filter.FilterType + ")");
                    }
                }
                EventDescriptor pressed = TypeDescriptor.GetEvents(component)["RegisteredButtonPressed"];
                Console.WriteLine("Event: " + pressed.Name + " of type " + pressed.EventType);

                host.DestroyComponent(component);
                Console.WriteLine("Destroyed: " + (component.Site == null));
            }
        }
    }
}
