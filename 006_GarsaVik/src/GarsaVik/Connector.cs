using System.Collections;
using System.Data;
using MySql.Data.MySqlClient;

namespace GarsaVik
{
    public class Connector
    {
        public DataSet dataSet1;
        public Hashtable ContactFieldTranslations;
        public Hashtable CompanyFieldTranslations;
        public Hashtable LearnerFieldTranslations;

        #region Connector
        public Connector()
		{
        }
        
		#endregion



    }

}
