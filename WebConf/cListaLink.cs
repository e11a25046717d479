/*
 * Loads and saves the web server link list against the WebServerLinks table through a base
 * collection class. Loading sets a select query ordered by name, and RiempiCampi copies each row
 * into a cLink. Saving sets a delete-all statement and an insert stored procedure, and
 * CompilaParametri fills each link's parameters.
 */
using System.Data.SqlClient;
using System.Data;
using System.Data.SqlTypes;

using ClassiBase;


namespace WebConf
{
    public class cListaLink : cMyTableCollPlus<cLink, string>
    {

        //CONSTRUCTOR
        public cListaLink()
        {
        }

        public override bool CaricaDati()
        {
            SelectQuery = "select * from WebServerLinks order by WL_Nome";
            return base.CaricaDati();
        }

        public override bool SalvaDati()
        {
            // The delete query clears every row of the table, so the stored links become whatever
            // the save then inserts.
            DeleteQuery = "delete from WebServerLinks";
            StoredProcedure = "INSERT_WEBSERVERLINKS";
            return base.SalvaDati();
        }

        protected override void CompilaParametri(cLink p, SqlCommand Comm)
        {
            cLink t = p;
            SqlParameter myParam;


            // Each text is sent as VarChar with a set size: 100 for the name, 200 for description
            // and link, 500 for the image.
            myParam = Comm.Parameters.Add("@Nome", SqlDbType.VarChar, 100);
            myParam.Value = p.Nome;
            myParam = Comm.Parameters.Add("@Descrizione", SqlDbType.VarChar, 200);
            myParam.Value = p.Descrizione;
            myParam = Comm.Parameters.Add("@Immagine", SqlDbType.VarChar, 500);
            myParam.Value = p.Immagine;
            myParam = Comm.Parameters.Add("@Link", SqlDbType.VarChar, 200);
            myParam.Value = p.Link;
            
            t = null;
        }

        protected override void RiempiCampi(cLink p, DataRow myRow)
        {
            cLink t = p;

            // Each column is read with ToString, so a database null becomes an empty string rather
            // than null.
            t.Nome = myRow["WL_Nome"].ToString();
            t.Descrizione = myRow["WL_Descrizione"].ToString();
            t.Immagine = myRow["WL_Immagine"].ToString();
            t.Link = myRow["WL_Link"].ToString();

            t = null;
        }
    }
}
