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

        /// <summary>
        /// Drops the rows and columns of a table of dataSet1 that a lookup fills, so that the next
        /// fill holds only that lookup's rows (a fill adds to what the table already holds). A
        /// table not filled yet is left alone.
        /// </summary>
        protected void ResetTable(string name)
        {
            DataTable table = dataSet1.Tables[name];
            if (table != null)
                table.Reset();
        }

        #region Connector
        public Connector()
		{
        }
        
		#endregion



    }

}
