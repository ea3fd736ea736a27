/* averyLabels: the preset label sheet layouts (tblLabelConfigs rows that are not custom). LabelTypeID is the
   Avery product number; sizes, margins and pitches in inches. */
INSERT INTO [dbo].[tblLabelConfigs] ([LabelName], [LabelTypeID], [IsCustom], [CustomItemsAcross], [CustomItemsDown], [CustomWidth], [CustomHeight], [CustomTopMargin], [CustomLeftMargin], [CustomHorizPitch], [CustomVertPitch]) VALUES
    ('Avery 5160 Address (1" x 2 5/8")', 5160, 0, 3, 10, 2.625, 1, 0.5, 0.1875, 2.75, 1),
    ('Avery 5161 Address (1" x 4")', 5161, 0, 2, 10, 4, 1, 0.5, 0.15625, 4.1875, 1),
    ('Avery 5162 Address (1 1/3" x 4")', 5162, 0, 2, 7, 4, 1.3333, 0.8333, 0.15625, 4.1875, 1.3333),
    ('Avery 5163 Shipping (2" x 4")', 5163, 0, 2, 5, 4, 2, 0.5, 0.15625, 4.1875, 2),
    ('Avery 5164 Shipping (3 1/3" x 4")', 5164, 0, 2, 3, 4, 3.3333, 0.5, 0.15625, 4.1875, 3.3333),
    ('Avery 5167 Return Address (1/2" x 1 3/4")', 5167, 0, 4, 20, 1.75, 0.5, 0.5, 0.28125, 2.0625, 0.5),
    ('Avery 5195 Return Address (2/3" x 1 3/4")', 5195, 0, 4, 15, 1.75, 0.6667, 0.5, 0.28125, 2.0625, 0.6667)
GO
