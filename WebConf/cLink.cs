/*
 * Holds one web server link (name, description, image and link text) as a serializable item of a
 * keyed collection. The name doubles as the item's key. Both the typed Clone and the ICloneable
 * one hand back the copy made by the shared clone routine.
 */
using System;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using ClassiBase;

namespace WebConf
{
    [Serializable]
    public class cLink:IMyCollObj<string>
    {
        private string mNome;
        private string mDescrizione;
        private string mImmagine;
        private string mLink;
       
        //CONSTRUCTOR
        public cLink()
        {
            // Fields start as empty strings rather than null, so a new link reads back empty text
            // from every property.
            mNome = "";
            mDescrizione = "";
            mImmagine = "";
            mLink = "";
        }

        //PUBLIC PROPERTIES
        public string Nome
        {
            get
            {
                return mNome;
            }
            set
            {
                mNome = value;
            }
        }

        public string Descrizione
        {
            get 
            {
                return mDescrizione;
            }
            set 
            {
                mDescrizione = value;
            }
        }

        public string Immagine
        {
            get 
            {
                return mImmagine;
            }
            set 
            {
                mImmagine = value;
            }
        }

        public string Link
        {
            get 
            {
                return mLink;
            }
            set 
            {
                mLink = value;
            }
        }
        /// <summary>
        /// The key is the name itself and has no setter of its own, so assigning Nome also changes
        /// the key.
        /// </summary>
        public string Key
        {
            get
            {
                return mNome;
            }
        }

        public cLink Clone()
        {
            return GlobalFunctions.CloneObject(this);
        }
        /// <summary>
        /// Routes the untyped interface Clone to the typed one, so both return the same kind of
        /// copy.
        /// </summary>
        object ICloneable.Clone()
        {
            return this.Clone();
        }
    }
}
