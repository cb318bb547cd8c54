namespace ZenroLin.Simplified
{
    public interface IDisplayDataInterface
    {
        /// <summary>
        /// Returns a form that can be shown and closed for the requested test data.
        /// </summary>
        IFormStackable DisplayDataInterface(TestDataIdentifierArgs dataRequestedArgs);
    }

    public interface IFormStackable
    {
        void CloseFormStackable();
        void Show();
    }

}
