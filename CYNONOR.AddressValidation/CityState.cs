/*
 * Looks up the city and state for a zip code through a stored procedure on the geography database.
 * It opens a new connection for each call and reads both values from output parameters.
 */
namespace CYNONOR.AddressValidation
{
    public class CityState
    {
        public string ZipCode { get; set; }
        public string City { get; set; }
        public string State { get; set; }
    }

    public class CityStateRepository : ICityStateRepository
    {
        public CityState CityStateGet(string ZipCode)
        {
            // The connection and command are disposed by the using blocks on every path, including
            // when the procedure throws.
            using (System.Data.SqlClient.SqlConnection cn = new System.Data.SqlClient.SqlConnection(Database.GeographyConnection))
            {
                cn.Open();
                using (System.Data.SqlClient.SqlCommand cmd = cn.CreateCommand())
                {
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    cmd.CommandText = "uspCityStateGetByZipCode";
                    cmd.Parameters.AddWithValue("ZipCode", ZipCode);
                    // The output sizes are fixed, so City holds at most 100 characters and State
                    // at most 2.
                    System.Data.SqlClient.SqlParameter paramCity = new System.Data.SqlClient.SqlParameter("City", System.Data.SqlDbType.VarChar, 100);
                    paramCity.Direction = System.Data.ParameterDirection.Output;
                    cmd.Parameters.Add(paramCity);
                    System.Data.SqlClient.SqlParameter paramState = new System.Data.SqlClient.SqlParameter("State", System.Data.SqlDbType.VarChar, 2);
                    paramState.Direction = System.Data.ParameterDirection.Output;
                    cmd.Parameters.Add(paramState);
                    cmd.ExecuteNonQuery();
                    // A database NULL comes back as DBNull.Value, which passes the null check and
                    // becomes an empty string. A true null only remains if the value was never
                    // set.
                    return new CityState() { ZipCode = ZipCode, City = paramCity.Value != null ? paramCity.Value.ToString() : null, State = paramState.Value != null ? paramState.Value.ToString() : null };
                }
            }
        }
    }
}
