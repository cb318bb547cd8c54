using ZenroLin.Messaging;
using System;

namespace ZenroLin {
    /// <summary>
    /// the contract that all TestSetupViews need to obey
    /// </summary>
    public interface ITestSetupView {

        /// <summary>
        /// raised when the user wants to initiate running a test
        /// </summary>
        event EventHandler<ITestSetup> RunTestRequested;
        /// <summary>
        /// save the test setup
        /// </summary>
        event EventHandler<SaveTestSetupRequestedArgs> SaveTestSetupRequested;

        /// <summary>
        /// update the display with new test 
        /// </summary>
        /// <param name="testSetup"></param>
        void RefreshTestSetup(ITestSetup testSetup);

        /// <summary>
        /// the motor note associated with the test setup
        /// </summary>
        PreTestNote Note { get; set; }

        /// <summary>
        /// the ITestSetup that is being displayed
        /// </summary>
        ITestSetup TestSetup { get; set; }


        /// <summary>
        /// save the test sebup.  This is done before a test execution
        /// </summary>
        void saveTestSetup();
    }
}
