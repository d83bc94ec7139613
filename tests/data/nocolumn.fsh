# No column of either kind: a mixer between two streams.
version 34.0
time 20
interval 0.1
strategy batch
cyclic no
cycle_time 0
components A B
block M1 mixer
stream S1 chrom_Material_Connection - M1
stream S2 chrom_Material_Connection M1 -
context M1
