namespace ZenroLin.Simplified
{
    public interface IDisplayDataInterface
    {
        /// <summary>
        /// Returns a form that can be shown and closed for the requested test data.
        /// </summary>
        IFormStackable DisplayDataInterface(TestDataIdentifierArgs dataRequestedArgs);

        /// <summary>
        /// Returns the capture form that runs the test of this setup.
        /// </summary>
        IFormStackable ShowDataCapture(ITestSetup testSetup);
    }

    public interface IFormStackable
    {
        void CloseFormStackable();
        void Show();
    }

}
