using System.ComponentModel;
using System.ComponentModel.Design;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace CaptureHButtonsControl.Design.Tests
{
    public class DesignerTests
    {
        [Fact]
        public void AFormsDesignerHostsTheComponent()
        {
            using (DesignSurface surface = new DesignSurface())
            {
                surface.BeginLoad(typeof(Form));
                IDesignerHost host = (IDesignerHost)surface.GetService(typeof(IDesignerHost));
                CaptureHButtons component = (CaptureHButtons)host.CreateComponent(typeof(CaptureHButtons), "captureHButtons1");

                Assert.Equal("captureHButtons1", component.Site.Name);
                Assert.Contains(new ToolboxItemFilterAttribute("NETCF", ToolboxItemFilterType.Require), TypeDescriptor.GetAttributes(component).OfType<ToolboxItemFilterAttribute>());
                Assert.Equal(typeof(CaptureHButtons.CapturedButtonEventHandler), TypeDescriptor.GetEvents(component)["RegisteredButtonPressed"].EventType);

                host.DestroyComponent(component);
                Assert.Null(component.Site);
            }
        }
    }
}
