-- Sample data for db/schema.sql: two applications (README), a few states and provinces, the
-- counties and DMAs of Illinois and Wisconsin, ZIP codes and ZIP+4s whose status codes reach each
-- branch of the Melissa geocoder's database lookup, and two Canadian postal codes.
insert into config.application (applicationid, name, appcode, isactive) values
    (1, 'Sample application', '3f2504e0-4f89-11d3-9a0c-0305e82c3301', true),
    (2, 'Retired application', '7c9e6679-7425-40de-944b-e07fc1f90ae7', false);

insert into dbo.stateprovince (code, countrycode, name, isterritory) values
    ('IL', 'US', 'Illinois', false),
    ('IN', 'US', 'Indiana', false),
    ('WI', 'US', 'Wisconsin', false),
    ('PR', 'US', 'Puerto Rico', true),
    ('BC', 'CA', 'British Columbia', false),
    ('ON', 'CA', 'Ontario', false),
    ('QC', 'CA', 'Quebec', false);

insert into dbo.us_county (state, countycode, countyname, countyfips) values
    ('IL', '031', 'Cook', '17031'),
    ('IL', '043', 'DuPage', '17043'),
    ('IL', '167', 'Sangamon', '17167'),
    ('WI', '025', 'Dane', '55025'),
    ('WI', '079', 'Milwaukee', '55079');

insert into dbo.dma (dma_id, dmaname) values
    (602, 'Chicago'),
    (648, 'Champaign & Springfield-Decatur'),
    (617, 'Milwaukee'),
    (669, 'Madison');
insert into dbo.dma_state (dma_id, state) values
    (602, 'IL'), (602, 'IN'), (648, 'IL'), (617, 'WI'), (669, 'WI');

-- Status "5" is the only one the ZIP-only lookup accepts; 53704 is inactive.
insert into dbo.us_zipcode (zipcode, city, state, latitude, longitude, statuscode, isactive) values
    ('62701', 'Springfield', 'IL', 39.800130, -89.649270, '5', true),
    ('60601', 'Chicago', 'IL', 41.885310, -87.621730, '5', true),
    ('60602', 'Chicago', 'IL', 41.883070, -87.629050, '1', true),
    ('53703', 'Madison', 'WI', 43.077260, -89.383160, '5', true),
    ('53704', 'Madison', 'WI', 43.120270, -89.352080, '5', false);

-- Status codes starting 9, 7, 4E, BE and RE, and R, give the ZIP+4's point (the ZIP's center for
-- ZIP+4 0000; a postal code point for R), 5 the ZIP's center, and any other no point.
insert into dbo.us_zipcode_zip4_final (zipcode, zip4, latitude, longitude, statuscode) values
    ('62701', '1234', 39.801150, -89.650110, '9'),
    ('62701', '0000', 39.800130, -89.649270, '9'),
    ('60601', '5001', 41.886020, -87.622450, '7'),
    ('60601', '5002', 41.884730, -87.620880, '4E'),
    ('60601', '5003', 41.885310, -87.621730, '5'),
    ('60601', '5004', 41.885900, -87.623010, '2'),
    ('53703', '3000', 43.074650, -89.384230, 'BE'),
    ('53703', '3001', 43.075110, -89.381950, 'RE'),
    ('53703', '3002', 43.076020, -89.382870, 'R');
comment on table dbo.us_zipcode_zip4_final is '{"version": "2024.06"}';

insert into dbo.ca_postalcode (postalcode, postalcodeextended, city, province, latitude, longitude) values
    ('K1A', '0B1', 'Ottawa', 'ON', 45.421530, -75.697190),
    ('H2Y', '1C6', 'Montreal', 'QC', 45.504770, -73.556220);
