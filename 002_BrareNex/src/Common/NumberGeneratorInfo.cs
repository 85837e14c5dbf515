using BrareNex.Common.Extensions;
using System;
using System.Data;
using System.Linq;

namespace BrareNex.Common
{
    /// <summary>
    /// Contains the definitions to use for auto generating a unique sequential number based on the rules of the table
    /// </summary>
    [Serializable]
    public class NumberGeneratorInfo
    {
        /// <summary>
        /// Gets or sets the  ID of this number generator
        /// </summary>
        public short ID { get; set; } = -1;

        /// <summary>
        /// Gets or sets the name/title of this number generator
        /// </summary>
        public string Name { get; set; } = "";

        /// <summary>
        /// Gets or sets a prefix string to apply at the start of the Nrdigits
        /// </summary>
        public string Prefix { get; set; } = "";

        /// <summary>
        /// Gets or sets a sufix to apply at the end of the Nrdigits
        /// </summary>
        public string Suffix { get; set; } = "";

        /// <summary>
        /// Gets or sets the number of digits to use for the sequential numeric portion of the generated number. The result is padded with zeroes in the front if necessary
        /// </summary>
        public byte NrDigits { get; set; } = 5;

        /// <summary>
        /// Gets or sets the value of the sequential numeric portion of the generated number. This is incremented automatically
        /// </summary>
        public int NextSeqNo { get; set; } = 1;

        /// <summary>
        /// Initializes a new empty instance of the <see cref="NumberGeneratorInfo" /> class.
        /// </summary>
        public NumberGeneratorInfo()
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NumberGeneratorInfo" /> class with the given ID and name
        /// </summary>
        /// <param name="id">The number generator ID.</param>
        /// <param name="Name">The number generator name.</param>
        public NumberGeneratorInfo(short id, string Name)
        {
            ID = id;
            this.Name = Name;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NumberGeneratorInfo" /> class from a data row as would be returnd from the Number Generator table
        /// </summary>
        /// <param name="Row">The database table row to use to generate the object.</param>
        public NumberGeneratorInfo(DataRow Row)
        {
            if (Row.Table.Columns.Contains("NumberGeneratorID"))
                ID = Row["NumberGeneratorID"].ToInt16();
            else if (Row.Table.Columns.Contains("ID"))
                ID = Row["ID"].ToInt16();

            if (Row.Table.Columns.Contains("NumberGenerator"))
                Name = Row["NumberGenerator"].ToString();
            else if (Row.Table.Columns.Contains("Name"))
                Name = Row["Name"].ToString();

            Prefix = Row["Prefix"].ToString();
            Suffix = Row["Suffix"].ToString();
            NrDigits = (byte)Row["NrDigits"].ToInt16();
            NextSeqNo = Row["NextSeqNo"].ToInt();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NumberGeneratorInfo" /> class from the values of an existing object
        /// </summary>
        /// <param name="Src">The source object to copy from.</param>
        public NumberGeneratorInfo(NumberGeneratorInfo Src) : this(Src.ID, Src.Name)
        {
            Prefix = Src.Prefix;
            Suffix = Src.Suffix;
            NrDigits = Src.NrDigits;
            NextSeqNo = Src.NextSeqNo;
        }


        /// <summary>
        /// Returns the Name of this number generator object
        /// </summary>
        /// <returns>A string containing the Name of this object</returns>
        public override string ToString() => Name;

        /// <summary>
        /// Returns a formatted string number represent the next sequence using the rules for this generator.
        /// </summary>
        /// <remarks>This function does not update the rec in the database Number generator table. Use the <see cref="DatabaseTable.IncrementNextNumber(int, bool)"/> call for the server table in question to update the record.</remarks>
        /// <returns>A string containing the new number to use for the next create process.</returns>
        public string GetNextGeneratedNumber()
        {
            return Prefix + NextSeqNo.ToString(new string('0', NrDigits)) + Suffix;
        }
    }
}
