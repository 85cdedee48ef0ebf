/*
 * Carries a step message and optional progress counts for the silent service events. Because it
 * derives from CancelEventArgs, a progress handler can set Cancel, and the loader then stops by
 * throwing.
 */
using System.ComponentModel;

namespace Obtaza.PrideLia.COVelmeria
{
    public class SageServiceSilentEventArgs : CancelEventArgs
    {
        // Constants
        public const string FIELD_StepDescripton = "StepDescripton";
        public const string FIELD_TotalSteps = "TotalSteps";
        public const string FIELD_CurrentStep = "CurrentStep";

        // Fields
        private string _stepDescripton;
        private int _totalSteps;
        private int _currentStep;

        // Properties
        public string StepDescripton
        {
            get { return _stepDescripton; }
            set { _stepDescripton = value; }
        }
        public int TotalSteps
        {
            get { return _totalSteps; }
        }
        public int CurrentStep
        {
            get { return _currentStep; }
        }

        // Constructor
        public SageServiceSilentEventArgs(string stepDescripton, int totalSteps, int currentStep)
        {
            _stepDescripton = stepDescripton;
            _totalSteps = totalSteps;
            _currentStep = currentStep;
        }
        /// <summary>
        /// A message with no position; both counts are zero.
        /// </summary>
        public SageServiceSilentEventArgs(string stepDescripton)
        {
            _stepDescripton = stepDescripton;
            _totalSteps = 0;
            _currentStep = 0;
        }
    }
}
