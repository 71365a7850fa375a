Placeholder for the CoCut Professional macro for CorelDRAW (version 11); stands in for the maker's file.
