/*
 * Checks the configured credentials and customer code against the main web service and returns its
 * yes-or-no answer.
 */
using PieceCounterConduit.PieceCounterWebServices;

namespace PieceCounterConduit
{
    public class CustomerConfiguration
    {
        public static bool Validate(AppConfig ac)
        {
            PieceCounter webService = new PieceCounter{Url = ac.FullWebServiceUrl };
            return webService.ValidateCustomer(ac.ConduitUserName, ac.ConduitPassword, ac.CustomerCode);
        }

    }
}
