using System;
using System.Data;
using System.Data.SqlClient;


namespace TableInfoData
{
    public class SQLTableDetails
    {
        public SQLTableDetails()
        {
            //constructor
        }


        /// <summary>
        /// Returns the TableOwners and TableList tables, leaving out INFORMATION_SCHEMA and the
        /// dtproperties table.
        /// </summary>
        public DataSet GetTableList(System.String ConnectionString)
        {
            String SQLString;

            //  Working dataset that will be returned 
            DataSet TableInfo = new DataSet("TableInfo");

            //Get list of owners/schemas and save as Owners table
            SQLString = "SELECT DISTINCT Table_Schema " +
                "FROM Information_Schema.Tables " +
                "WHERE Table_Schema <> 'INFORMATION_SCHEMA'";

            SqlDataAdapter TableAdapter = new SqlDataAdapter(SQLString, ConnectionString);

            // Fill opens and closes the connection itself because it is closed here, and it
            // creates the named table in the data set; a second Fill into an existing name would
            // add rows to it instead.
            TableAdapter.Fill(TableInfo, "TableOwners");

            //Get list of tables
            SQLString = "SELECT Table_Schema, Table_Name " +
                "FROM Information_Schema.Tables " +
                "WHERE Table_Type = 'Base Table' AND Table_Name <> 'dtproperties'";

            //re-use the adapter with the new query
            TableAdapter.SelectCommand.CommandText = SQLString;

            //fill a new table
            TableAdapter.Fill(TableInfo, "TableList");

            return TableInfo;

        }  //Close GetTableList


        /// <summary>
        /// The five result tables are filled in order on one adapter, and any failing call throws
        /// before the data set is returned.
        /// </summary>
        public  DataSet GetTableDetails(System.String ConnectionString, System.String TableName)
        {
            String SQLString;

            //  working dataset that will be returned
            DataSet TableInfo = new DataSet("TableDetails");
            //  Create an empty dataset adapter to re-use
            SqlDataAdapter TableAdapter = new SqlDataAdapter("", ConnectionString);
            //  The table name is passed as a parameter to every stored proc call
            TableAdapter.SelectCommand.Parameters.AddWithValue("@TableName", TableName ?? String.Empty);


            //Step 1.  Get this table's column definitions
            SQLString = "EXEC sp_MShelpcolumns @TableName, null, 'id', 1";
            // set the command text of the dataset adapter
            TableAdapter.SelectCommand.CommandText = SQLString;
            // fill the dataset with the results of the stored proc.
            TableAdapter.Fill(TableInfo, "TableColumns");



            //Step 2.  Get foreign keys
            SQLString = "EXEC sp_MStablerefs @TableName, N'actualtables', N'both', null";
            // Only the command text is swapped between steps, so the parameter stays bound and
            // each result lands under its own table name.
            TableAdapter.SelectCommand.CommandText = SQLString;
            TableAdapter.Fill(TableInfo, "TableFKs");


            //Step 3.  Get check constraints
            SQLString = "EXEC sp_MStablechecks @TableName";
            TableAdapter.SelectCommand.CommandText = SQLString;
            TableAdapter.Fill(TableInfo, "TableCheckConstraints");


            //Step 4.  Get indexes
            SQLString = "EXEC sp_MShelpindex @TableName, null, 1";
            TableAdapter.SelectCommand.CommandText = SQLString;
            TableAdapter.Fill(TableInfo, "TableIndexes");


            //Step 5.  Get privileges
            SQLString = "EXEC sp_MSobjectprivs @TableName";
            TableAdapter.SelectCommand.CommandText = SQLString;
            TableAdapter.Fill(TableInfo, "TablePermissions");

           
            return TableInfo;
        }
    }
}
