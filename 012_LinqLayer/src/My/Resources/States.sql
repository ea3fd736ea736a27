/* States: the country and the states and territories of the state lists (valTblStates). */
INSERT INTO [dbo].[valTblCountries] ([fldCountryName], [SortOrder]) VALUES ('United States', 1)
GO
DECLARE @country int = (SELECT MIN([fldCountryID]) FROM [dbo].[valTblCountries] WHERE [fldCountryName] = 'United States')
INSERT INTO [dbo].[valTblStates] ([State/Province], [StateName], [NeedsAttention], [CountryID]) VALUES
    ('AL', 'Alabama', 0, @country), ('AK', 'Alaska', 0, @country), ('AZ', 'Arizona', 0, @country),
    ('AR', 'Arkansas', 0, @country), ('CA', 'California', 0, @country), ('CO', 'Colorado', 0, @country),
    ('CT', 'Connecticut', 0, @country), ('DE', 'Delaware', 0, @country), ('DC', 'District of Columbia', 0, @country),
    ('FL', 'Florida', 0, @country), ('GA', 'Georgia', 0, @country), ('HI', 'Hawaii', 0, @country),
    ('ID', 'Idaho', 0, @country), ('IL', 'Illinois', 0, @country), ('IN', 'Indiana', 0, @country),
    ('IA', 'Iowa', 0, @country), ('KS', 'Kansas', 0, @country), ('KY', 'Kentucky', 0, @country),
    ('LA', 'Louisiana', 0, @country), ('ME', 'Maine', 0, @country), ('MD', 'Maryland', 0, @country),
    ('MA', 'Massachusetts', 0, @country), ('MI', 'Michigan', 0, @country), ('MN', 'Minnesota', 0, @country),
    ('MS', 'Mississippi', 0, @country), ('MO', 'Missouri', 0, @country), ('MT', 'Montana', 0, @country),
    ('NE', 'Nebraska', 0, @country), ('NV', 'Nevada', 0, @country), ('NH', 'New Hampshire', 0, @country),
    ('NJ', 'New Jersey', 0, @country), ('NM', 'New Mexico', 0, @country), ('NY', 'New York', 0, @country),
    ('NC', 'North Carolina', 0, @country), ('ND', 'North Dakota', 0, @country), ('OH', 'Ohio', 0, @country),
    ('OK', 'Oklahoma', 0, @country), ('OR', 'Oregon', 0, @country), ('PA', 'Pennsylvania', 0, @country),
    ('RI', 'Rhode Island', 0, @country), ('SC', 'South Carolina', 0, @country), ('SD', 'South Dakota', 0, @country),
    ('TN', 'Tennessee', 0, @country), ('TX', 'Texas', 0, @country), ('UT', 'Utah', 0, @country),
    ('VT', 'Vermont', 0, @country), ('VA', 'Virginia', 0, @country), ('WA', 'Washington', 0, @country),
    ('WV', 'West Virginia', 0, @country), ('WI', 'Wisconsin', 0, @country), ('WY', 'Wyoming', 0, @country),
    ('AS', 'American Samoa', 0, @country), ('GU', 'Guam', 0, @country), ('MP', 'Northern Mariana Islands', 0, @country),
    ('PR', 'Puerto Rico', 0, @country), ('VI', 'U.S. Virgin Islands', 0, @country)
GO
