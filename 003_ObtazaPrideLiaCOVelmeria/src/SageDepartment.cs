/*
 * Holds a department's reference and name, set once through a constructor that takes the name
 * before the reference; DisplayName joins them as "[reference] name", e.g. "[3] Sales".
 */
namespace Obtaza.PrideLia.COVelmeria
{
    public class SageDepartment
    {
        #region VARIABLES
        private string _ref;
        private string _name; 
        #endregion

        #region PROPERTIES
        public string Reference
        {
            get { return _ref; }
        }

        public string Name
        {
            get { return _name; }
        }

        public string DisplayName
        {
            get { return string.Format("[{0}] {1}", Reference.ToString(), Name); }
        } 
        #endregion

        #region CONSTRUCTORS
        public SageDepartment(string name, string reference)
        {
            _name = name;
            _ref = reference;
        } 
        #endregion
    }
}
