/*
 * Converts EMI files between raw bytes and EmiConfig. Serializing starts from an input model, not
 * from an EmiConfig.
 */
using GaltaLio.Domain.Emi;
using GaltaLio.Models.Emi;

namespace GaltaLio.Services
{
    public interface IEmiService
    {
        EmiConfig Deserialize(byte[] emiFile);
        byte[] Serialize(EmiConfigInputModel inputModel);
    }
}
