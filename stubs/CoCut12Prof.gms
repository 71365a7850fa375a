Placeholder for the CoCut Professional macro for CorelDRAW (version 12); stands in for the maker's file.
