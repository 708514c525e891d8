namespace EDMD
{
    /// <summary>
    /// The zip helpers of the EDMD files (.idz), under the name the readers and writers use. The work is
    /// done by cwEDMDUDT.clsEdmdUDT.Zip, which the parts that can't reference this assembly use too.
    /// </summary>
    public class Zip : cwEDMDUDT.clsEdmdUDT.Zip
    {
    }
}
