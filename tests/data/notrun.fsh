# A chromatography and an ion-exchange column before the simulation has run (time 0).
version 34.0
time 0
interval 0.1
strategy batch
cyclic no
cycle_time 0
components H A
block B1 chrom_column
block X1 ionx_column H
stream S1 chrom_Material_Connection - B1
stream S2 chrom_Material_Connection B1 -
stream S3 ionx_Material_Connection - X1
stream S4 ionx_Material_Connection X1 -
context B1
